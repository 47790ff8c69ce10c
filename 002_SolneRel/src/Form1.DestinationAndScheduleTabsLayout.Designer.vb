Partial Class Form1
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        '
        'Label22
        '
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(6, 19)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(133, 20)
        Me.Label22.TabIndex = 22
        Me.Label22.Tag = "\__Benutzerdatenbanken:__non system databases:"
        Me.Label22.Values.Text = "Benutzerdatenbanken:"
        '
        'CheckedListBoxDB_2
        '
        Me.CheckedListBoxDB_2.CheckOnClick = True
        Me.CheckedListBoxDB_2.FormattingEnabled = True
        Me.CheckedListBoxDB_2.Location = New System.Drawing.Point(10, 44)
        Me.CheckedListBoxDB_2.Name = "CheckedListBoxDB_2"
        Me.CheckedListBoxDB_2.Size = New System.Drawing.Size(803, 300)
        Me.CheckedListBoxDB_2.TabIndex = 5
        '
        'CheckBoxSysDB_2
        '
        Me.CheckBoxSysDB_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxSysDB_2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxSysDB_2.Location = New System.Drawing.Point(585, 19)
        Me.CheckBoxSysDB_2.Name = "CheckBoxSysDB_2"
        Me.CheckBoxSysDB_2.Size = New System.Drawing.Size(176, 20)
        Me.CheckBoxSysDB_2.TabIndex = 4
        Me.CheckBoxSysDB_2.Tag = "\__Systemdatenbanken sichern__backup system databases"
        Me.CheckBoxSysDB_2.Text = "Systemdatenbanken sichern"
        Me.CheckBoxSysDB_2.Values.Text = "Systemdatenbanken sichern"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.PanelServer4)
        Me.TabPage8.Location = New System.Drawing.Point(4, 19)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(840, 555)
        Me.TabPage8.TabIndex = 8
        Me.TabPage8.Text = "Server4"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'PanelServer4
        '
        Me.PanelServer4.Controls.Add(Me.GroupBox16)
        Me.PanelServer4.Controls.Add(Me.GroupBox17)
        Me.PanelServer4.Location = New System.Drawing.Point(4, 1)
        Me.PanelServer4.Name = "PanelServer4"
        Me.PanelServer4.Size = New System.Drawing.Size(833, 551)
        Me.PanelServer4.TabIndex = 24
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.L_IP_3)
        Me.GroupBox16.Controls.Add(Me.BIP_3)
        Me.GroupBox16.Controls.Add(Me.CBRemote_3)
        Me.GroupBox16.Controls.Add(Me.KryptonLabel4)
        Me.GroupBox16.Controls.Add(Me.NUD_PORT_3)
        Me.GroupBox16.Controls.Add(Me.ButtonVDICREATE_3)
        Me.GroupBox16.Controls.Add(Me.NUD_TOUT_3)
        Me.GroupBox16.Controls.Add(Me.ComboBoxInstance_3)
        Me.GroupBox16.Controls.Add(Me.ButtonDBSettings_3)
        Me.GroupBox16.Controls.Add(Me.Button1_3)
        Me.GroupBox16.Controls.Add(Me.Label23)
        Me.GroupBox16.Controls.Add(Me.TextBox1_3)
        Me.GroupBox16.Controls.Add(Me.TextBox2_3)
        Me.GroupBox16.Controls.Add(Me.Label24)
        Me.GroupBox16.Controls.Add(Me.Label26)
        Me.GroupBox16.Controls.Add(Me.Label27)
        Me.GroupBox16.Controls.Add(Me.CheckBox1_3)
        Me.GroupBox16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox16.Location = New System.Drawing.Point(4, 9)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(824, 160)
        Me.GroupBox16.TabIndex = 21
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "SQL- Server 4"
        '
        'L_IP_3
        '
        Me.L_IP_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.L_IP_3.Location = New System.Drawing.Point(473, 82)
        Me.L_IP_3.Name = "L_IP_3"
        Me.L_IP_3.Size = New System.Drawing.Size(89, 20)
        Me.L_IP_3.TabIndex = 51
        Me.L_IP_3.Tag = ""
        Me.L_IP_3.Values.Text = "KryptonLabel7"
        '
        'BIP_3
        '
        Me.BIP_3.Location = New System.Drawing.Point(398, 82)
        Me.BIP_3.Name = "BIP_3"
        Me.BIP_3.Size = New System.Drawing.Size(69, 25)
        Me.BIP_3.TabIndex = 50
        Me.BIP_3.Tag = "\__eigene IP...__own IP..."
        Me.BIP_3.Values.Text = "eigene IP..."
        '
        'CBRemote_3
        '
        Me.CBRemote_3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CBRemote_3.Location = New System.Drawing.Point(498, 19)
        Me.CBRemote_3.Name = "CBRemote_3"
        Me.CBRemote_3.Size = New System.Drawing.Size(103, 20)
        Me.CBRemote_3.TabIndex = 48
        Me.CBRemote_3.Text = "Remote Server"
        Me.CBRemote_3.Values.Text = "Remote Server"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KryptonLabel4.Location = New System.Drawing.Point(392, 56)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(124, 20)
        Me.KryptonLabel4.TabIndex = 47
        Me.KryptonLabel4.Tag = ""
        Me.KryptonLabel4.Values.Text = "Remote Backup Port:"
        '
        'NUD_PORT_3
        '
        Me.NUD_PORT_3.Location = New System.Drawing.Point(522, 56)
        Me.NUD_PORT_3.Maximum = New Decimal(New Integer() {9000, 0, 0, 0})
        Me.NUD_PORT_3.Minimum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NUD_PORT_3.Name = "NUD_PORT_3"
        Me.NUD_PORT_3.Size = New System.Drawing.Size(69, 22)
        Me.NUD_PORT_3.TabIndex = 46
        Me.NUD_PORT_3.Value = New Decimal(New Integer() {8000, 0, 0, 0})
        '
        'ButtonVDICREATE_3
        '
        Me.ButtonVDICREATE_3.Enabled = False
        Me.ButtonVDICREATE_3.Location = New System.Drawing.Point(636, 107)
        Me.ButtonVDICREATE_3.Name = "ButtonVDICREATE_3"
        Me.ButtonVDICREATE_3.Size = New System.Drawing.Size(177, 35)
        Me.ButtonVDICREATE_3.TabIndex = 45
        Me.ButtonVDICREATE_3.Tag = "\__&Remote Client installieren__Install &Remote Client "
        Me.ButtonVDICREATE_3.Values.Image = My.Resources.Resources.VDI_Install_16
        Me.ButtonVDICREATE_3.Values.Text = "&Remote Client installieren"
        '
        'NUD_TOUT_3
        '
        Me.NUD_TOUT_3.Location = New System.Drawing.Point(215, 54)
        Me.NUD_TOUT_3.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.NUD_TOUT_3.Name = "NUD_TOUT_3"
        Me.NUD_TOUT_3.Size = New System.Drawing.Size(69, 22)
        Me.NUD_TOUT_3.TabIndex = 43
        Me.NUD_TOUT_3.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ComboBoxInstance_3
        '
        Me.ComboBoxInstance_3.DropDownWidth = 300
        Me.ComboBoxInstance_3.Location = New System.Drawing.Point(167, 19)
        Me.ComboBoxInstance_3.Name = "ComboBoxInstance_3"
        Me.ComboBoxInstance_3.Size = New System.Drawing.Size(323, 21)
        Me.ComboBoxInstance_3.TabIndex = 40
        Me.ComboBoxInstance_3.Text = "KryptonComboBox1"
        '
        'ButtonDBSettings_3
        '
        Me.ButtonDBSettings_3.AutoSize = True
        Me.ButtonDBSettings_3.Location = New System.Drawing.Point(607, 63)
        Me.ButtonDBSettings_3.Name = "ButtonDBSettings_3"
        Me.ButtonDBSettings_3.Size = New System.Drawing.Size(206, 38)
        Me.ButtonDBSettings_3.TabIndex = 38
        Me.ButtonDBSettings_3.Tag = "\__Einstellungen übernehmen__Apply settings"
        Me.ButtonDBSettings_3.Values.Text = "Einstellungen übernehmen"
        '
        'Button1_3
        '
        Me.Button1_3.AutoSize = True
        Me.Button1_3.Location = New System.Drawing.Point(607, 19)
        Me.Button1_3.Name = "Button1_3"
        Me.Button1_3.Size = New System.Drawing.Size(206, 38)
        Me.Button1_3.TabIndex = 37
        Me.Button1_3.Tag = "\__Verbindung &Testen__&Test connection"
        Me.Button1_3.Values.Image = My.Resources.Resources.NET04
        Me.Button1_3.Values.Text = "Verbindung &Testen"
        '
        'Label23
        '
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(13, 19)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(110, 20)
        Me.Label23.TabIndex = 19
        Me.Label23.Values.Text = "DATABASE Server:"
        '
        'TextBox1_3
        '
        Me.TextBox1_3.Location = New System.Drawing.Point(167, 90)
        Me.TextBox1_3.Name = "TextBox1_3"
        Me.TextBox1_3.Size = New System.Drawing.Size(215, 20)
        Me.TextBox1_3.TabIndex = 5
        Me.TextBox1_3.Text = "TextBox5"
        '
        'TextBox2_3
        '
        Me.TextBox2_3.Location = New System.Drawing.Point(167, 123)
        Me.TextBox2_3.Name = "TextBox2_3"
        Me.TextBox2_3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox2_3.Size = New System.Drawing.Size(215, 20)
        Me.TextBox2_3.TabIndex = 6
        Me.TextBox2_3.Text = "TextBox6"
        '
        'Label24
        '
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(12, 90)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(97, 20)
        Me.Label24.TabIndex = 21
        Me.Label24.Tag = "\__Benutzer Name:__User ID:"
        Me.Label24.Values.Text = "Benutzer Name:"
        '
        'Label26
        '
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(11, 123)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(113, 20)
        Me.Label26.TabIndex = 23
        Me.Label26.Tag = "\__Benutzer Passwort:__User password:"
        Me.Label26.Values.Text = "Benutzer Passwort:"
        '
        'Label27
        '
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(13, 56)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(175, 20)
        Me.Label27.TabIndex = 25
        Me.Label27.Tag = "\__Command Timeout (Minuten):__Command Timeout (minutes):"
        Me.Label27.Values.Text = "Command Timeout (Minuten):"
        '
        'CheckBox1_3
        '
        Me.CheckBox1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1_3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBox1_3.Location = New System.Drawing.Point(398, 126)
        Me.CheckBox1_3.Name = "CheckBox1_3"
        Me.CheckBox1_3.Size = New System.Drawing.Size(236, 20)
        Me.CheckBox1_3.TabIndex = 8
        Me.CheckBox1_3.Tag = "\__Windows-Authentifizierung verwenden__Use Windows Authentication"
        Me.CheckBox1_3.Text = "Windows-Authentifizierung verwenden"
        Me.CheckBox1_3.Values.Text = "Windows-Authentifizierung verwenden"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.CheckBoxAllDB_3)
        Me.GroupBox17.Controls.Add(Me.Label28)
        Me.GroupBox17.Controls.Add(Me.CheckedListBoxDB_3)
        Me.GroupBox17.Controls.Add(Me.CheckBoxSysDB_3)
        Me.GroupBox17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox17.Location = New System.Drawing.Point(4, 175)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(824, 359)
        Me.GroupBox17.TabIndex = 22
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Tag = "\__zu sichernde Datenbanken__Databases to back up"
        Me.GroupBox17.Text = "zu sichernde Datenbanken"
        '
        'CheckBoxAllDB_3
        '
        Me.CheckBoxAllDB_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxAllDB_3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxAllDB_3.Location = New System.Drawing.Point(224, 19)
        Me.CheckBoxAllDB_3.Name = "CheckBoxAllDB_3"
        Me.CheckBoxAllDB_3.Size = New System.Drawing.Size(277, 20)
        Me.CheckBoxAllDB_3.TabIndex = 24
        Me.CheckBoxAllDB_3.Tag = "\__automatisch alle Benutzerdatenbanken sichern__backup all user databases automat" & _
            "ically"
        Me.CheckBoxAllDB_3.Text = "automatisch alle Benutzerdatenbanken sichern"
        Me.CheckBoxAllDB_3.Values.Text = "automatisch alle Benutzerdatenbanken sichern"
        '
        'Label28
        '
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(6, 19)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(133, 20)
        Me.Label28.TabIndex = 22
        Me.Label28.Tag = "\__Benutzerdatenbanken:__non system databases:"
        Me.Label28.Values.Text = "Benutzerdatenbanken:"
        '
        'CheckedListBoxDB_3
        '
        Me.CheckedListBoxDB_3.CheckOnClick = True
        Me.CheckedListBoxDB_3.FormattingEnabled = True
        Me.CheckedListBoxDB_3.Location = New System.Drawing.Point(10, 44)
        Me.CheckedListBoxDB_3.Name = "CheckedListBoxDB_3"
        Me.CheckedListBoxDB_3.Size = New System.Drawing.Size(803, 300)
        Me.CheckedListBoxDB_3.TabIndex = 5
        '
        'CheckBoxSysDB_3
        '
        Me.CheckBoxSysDB_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxSysDB_3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxSysDB_3.Location = New System.Drawing.Point(585, 19)
        Me.CheckBoxSysDB_3.Name = "CheckBoxSysDB_3"
        Me.CheckBoxSysDB_3.Size = New System.Drawing.Size(176, 20)
        Me.CheckBoxSysDB_3.TabIndex = 4
        Me.CheckBoxSysDB_3.Tag = "\__Systemdatenbanken sichern__backup system databases"
        Me.CheckBoxSysDB_3.Text = "Systemdatenbanken sichern"
        Me.CheckBoxSysDB_3.Values.Text = "Systemdatenbanken sichern"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox12)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Controls.Add(Me.GroupBox7)
        Me.TabPage4.Controls.Add(Me.GroupBox5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 19)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(840, 555)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Tag = "\__Sicherungsziel__Backupdestination"
        Me.TabPage4.Text = "Sicherungsziel"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label25)
        Me.GroupBox12.Controls.Add(Me.ButtonTemp)
        Me.GroupBox12.Controls.Add(Me.TextBoxTemp)
        Me.GroupBox12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox12.Location = New System.Drawing.Point(8, 383)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(824, 166)
        Me.GroupBox12.TabIndex = 28
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Tag = "\__Temp Verzeichnis__Temporary folder"
        Me.GroupBox12.Text = "Temp Verzeichnis"
        '
        'Label25
        '
        Me.Label25.ForeColor = System.Drawing.Color.Red
        Me.Label25.Location = New System.Drawing.Point(9, 51)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(802, 102)
        Me.Label25.TabIndex = 30
        Me.Label25.Tag = resources.GetString("Label25.Tag")
        Me.Label25.Text = "Bitte beachten Sie, dass dieses Verzeichnis Platz genug bieten muss, um temporär " & _
            "eine komplette Sicherung aufnehmen zu können."
        '
        'ButtonTemp
        '
        Me.ButtonTemp.Location = New System.Drawing.Point(780, 19)
        Me.ButtonTemp.Name = "ButtonTemp"
        Me.ButtonTemp.Size = New System.Drawing.Size(30, 29)
        Me.ButtonTemp.TabIndex = 29
        Me.ButtonTemp.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.ButtonTemp.Values.Text = ""
        '
        'TextBoxTemp
        '
        Me.TextBoxTemp.Location = New System.Drawing.Point(8, 20)
        Me.TextBoxTemp.Name = "TextBoxTemp"
        Me.TextBoxTemp.ReadOnly = True
        Me.TextBoxTemp.Size = New System.Drawing.Size(775, 20)
        Me.TextBoxTemp.TabIndex = 26
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.TextBoxDir)
        Me.GroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox3.Location = New System.Drawing.Point(8, 320)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(824, 53)
        Me.GroupBox3.TabIndex = 27
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "\__Dateisystem/Netzwerk Backup Ziel__local folder/network backup destination"
        Me.GroupBox3.Text = "Dateisystem/Netzwerk Backup Ziel"
        Me.GroupBox3.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(779, 19)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(30, 29)
        Me.Button3.TabIndex = 28
        Me.Button3.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.Button3.Values.Text = ""
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(6, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 20)
        Me.Label6.TabIndex = 23
        Me.Label6.Tag = "\__Pfad:__Path:"
        Me.Label6.Values.Text = "Ziel:"
        '
        'TextBoxDir
        '
        Me.TextBoxDir.Location = New System.Drawing.Point(123, 19)
        Me.TextBoxDir.Name = "TextBoxDir"
        Me.TextBoxDir.Size = New System.Drawing.Size(660, 20)
        Me.TextBoxDir.TabIndex = 0
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.LabelFTP)
        Me.GroupBox7.Controls.Add(Me.UD_FTPPORT)
        Me.GroupBox7.Controls.Add(Me.UD_FTPRESPONSETIMEOUT)
        Me.GroupBox7.Controls.Add(Me.B_FTPTestWrite)
        Me.GroupBox7.Controls.Add(Me.B_FTPTest)
        Me.GroupBox7.Controls.Add(Me.Label40)
        Me.GroupBox7.Controls.Add(Me.RBFTP3)
        Me.GroupBox7.Controls.Add(Me.RBFTP2)
        Me.GroupBox7.Controls.Add(Me.RBFTP1)
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Controls.Add(Me.TB_FTPServer)
        Me.GroupBox7.Controls.Add(Me.Label12)
        Me.GroupBox7.Controls.Add(Me.TB_FTPPW)
        Me.GroupBox7.Controls.Add(Me.Label9)
        Me.GroupBox7.Controls.Add(Me.TB_FTPName)
        Me.GroupBox7.Controls.Add(Me.Label8)
        Me.GroupBox7.Controls.Add(Me.LVFTP)
        Me.GroupBox7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox7.Location = New System.Drawing.Point(8, 110)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(824, 205)
        Me.GroupBox7.TabIndex = 26
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Tag = "\__FTP- Einstellungen__FTP- settings"
        Me.GroupBox7.Text = "FTP- Einstellungen"
        Me.GroupBox7.Visible = False
        '
        'LabelFTP
        '
        Me.LabelFTP.Location = New System.Drawing.Point(103, 84)
        Me.LabelFTP.Name = "LabelFTP"
        Me.LabelFTP.ReadOnly = True
        Me.LabelFTP.Size = New System.Drawing.Size(492, 20)
        Me.LabelFTP.TabIndex = 45
        Me.LabelFTP.Text = "KryptonTextBox1"
        '
        'UD_FTPPORT
        '
        Me.UD_FTPPORT.Location = New System.Drawing.Point(334, 43)
        Me.UD_FTPPORT.Maximum = New Decimal(New Integer() {12000, 0, 0, 0})
        Me.UD_FTPPORT.Name = "UD_FTPPORT"
        Me.UD_FTPPORT.Size = New System.Drawing.Size(52, 22)
        Me.UD_FTPPORT.TabIndex = 44
        Me.UD_FTPPORT.Value = New Decimal(New Integer() {22, 0, 0, 0})
        '
        'B_FTPTestWrite
        '
        Me.B_FTPTestWrite.Location = New System.Drawing.Point(617, 169)
        Me.B_FTPTestWrite.Name = "B_FTPTestWrite"
        Me.B_FTPTestWrite.Size = New System.Drawing.Size(194, 30)
        Me.B_FTPTestWrite.TabIndex = 40
        Me.B_FTPTestWrite.Tag = "\__Schreibrechte prüfen__Writing rights examine"
        Me.B_FTPTestWrite.Values.Text = "Schreibrechte prüfen"
        '
        'B_FTPTest
        '
        Me.B_FTPTest.AutoSize = True
        Me.B_FTPTest.Location = New System.Drawing.Point(617, 133)
        Me.B_FTPTest.Name = "B_FTPTest"
        Me.B_FTPTest.Size = New System.Drawing.Size(194, 30)
        Me.B_FTPTest.TabIndex = 39
        Me.B_FTPTest.Tag = "\__Anmelden__Announce"
        Me.B_FTPTest.Values.Text = "Anmelden"
        '
        'Label40
        '
        Me.Label40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label40.Location = New System.Drawing.Point(260, 46)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(59, 20)
        Me.Label40.TabIndex = 38
        Me.Label40.Values.Text = "FTP Port:"
        '
        'RBFTP3
        '
        Me.RBFTP3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RBFTP3.Location = New System.Drawing.Point(189, 16)
        Me.RBFTP3.Name = "RBFTP3"
        Me.RBFTP3.Size = New System.Drawing.Size(220, 20)
        Me.RBFTP3.TabIndex = 36
        Me.RBFTP3.Tag = "\__SFTP (SCP) - empfohlene Einstellung__SFTP (SCP) - recommended setting"
        Me.RBFTP3.Values.Text = "SFTP (SCP) - empfohlene Einstellung"
        '
        'RBFTP2
        '
        Me.RBFTP2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RBFTP2.Location = New System.Drawing.Point(75, 16)
        Me.RBFTP2.Name = "RBFTP2"
        Me.RBFTP2.Size = New System.Drawing.Size(78, 20)
        Me.RBFTP2.TabIndex = 35
        Me.RBFTP2.Tag = My.Resources.R_EN.keineGesamtsicherung
        Me.RBFTP2.Values.Text = "FTPS (SSL)"
        '
        'RBFTP1
        '
        Me.RBFTP1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RBFTP1.Location = New System.Drawing.Point(9, 16)
        Me.RBFTP1.Name = "RBFTP1"
        Me.RBFTP1.Size = New System.Drawing.Size(42, 20)
        Me.RBFTP1.TabIndex = 34
        Me.RBFTP1.Tag = My.Resources.R_EN.keineGesamtsicherung
        Me.RBFTP1.Values.Text = "FTP"
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(604, 84)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(115, 20)
        Me.Label14.TabIndex = 33
        Me.Label14.Tag = "\__Timeout (Minuten):__Timeout (minutes):"
        Me.Label14.Values.Text = "Timeout (Minuten):"
        '
        'Label13
        '
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(6, 84)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 20)
        Me.Label13.TabIndex = 30
        Me.Label13.Tag = "\__Pfad:__Path:"
        Me.Label13.Values.Text = "Pfad:"
        '
        'TB_FTPServer
        '
        Me.TB_FTPServer.Location = New System.Drawing.Point(103, 43)
        Me.TB_FTPServer.Name = "TB_FTPServer"
        Me.TB_FTPServer.Size = New System.Drawing.Size(150, 20)
        Me.TB_FTPServer.TabIndex = 27
        Me.TB_FTPServer.Text = "TextBox6"
        '
        'Label12
        '
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(6, 43)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(70, 20)
        Me.Label12.TabIndex = 26
        Me.Label12.Values.Text = "FTP Server:"
        '
        'TB_FTPPW
        '
        Me.TB_FTPPW.Location = New System.Drawing.Point(653, 49)
        Me.TB_FTPPW.Name = "TB_FTPPW"
        Me.TB_FTPPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TB_FTPPW.Size = New System.Drawing.Size(158, 20)
        Me.TB_FTPPW.TabIndex = 25
        Me.TB_FTPPW.Text = "TextBox5"
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(499, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(113, 20)
        Me.Label9.TabIndex = 24
        Me.Label9.Tag = "\__Benutzer Passwort:__User password:"
        Me.Label9.Values.Text = "Benutzer Passwort:"
        '
        'TB_FTPName
        '
        Me.TB_FTPName.Location = New System.Drawing.Point(653, 16)
        Me.TB_FTPName.Name = "TB_FTPName"
        Me.TB_FTPName.Size = New System.Drawing.Size(158, 20)
        Me.TB_FTPName.TabIndex = 21
        Me.TB_FTPName.Text = "TextBox4"
        '
        'Label8
        '
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(499, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(97, 20)
        Me.Label8.TabIndex = 20
        Me.Label8.Tag = "\__Benutzer Name:__User ID:"
        Me.Label8.Values.Text = "Benutzer Name:"
        '
        'LVFTP
        '
        Me.LVFTP.AutoArrange = False
        Me.LVFTP.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.LVFTP.FullRowSelect = True
        Me.LVFTP.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVFTP.HideSelection = False
        Me.LVFTP.Location = New System.Drawing.Point(9, 119)
        Me.LVFTP.MultiSelect = False
        Me.LVFTP.Name = "LVFTP"
        Me.LVFTP.ShowGroups = False
        Me.LVFTP.Size = New System.Drawing.Size(586, 80)
        Me.LVFTP.SmallImageList = Me.ImageList2
        Me.LVFTP.TabIndex = 0
        Me.LVFTP.UseCompatibleStateImageBehavior = False
        Me.LVFTP.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 545
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBoxZIP)
        Me.GroupBox5.Controls.Add(Me.CheckBoxAES)
        Me.GroupBox5.Controls.Add(Me.RadioButton3)
        Me.GroupBox5.Controls.Add(Me.RadioButton2)
        Me.GroupBox5.Controls.Add(Me.CheckBoxOwnDir)
        Me.GroupBox5.Controls.Add(Me.RadioButton1)
        Me.GroupBox5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox5.Location = New System.Drawing.Point(8, 10)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(824, 93)
        Me.GroupBox5.TabIndex = 25
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Tag = "\__Backup Ziel__store backups to ..."
        Me.GroupBox5.Text = "Backup Ziel"
        '
        'CheckBoxZIP
        '
        Me.CheckBoxZIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxZIP.CheckPosition = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
        Me.CheckBoxZIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxZIP.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxZIP.Location = New System.Drawing.Point(610, 60)
        Me.CheckBoxZIP.Name = "CheckBoxZIP"
        Me.CheckBoxZIP.Size = New System.Drawing.Size(197, 20)
        Me.CheckBoxZIP.TabIndex = 28
        Me.CheckBoxZIP.Tag = "\__Backups via ""Zip"" komprimieren__Compress backup files with ""Zip"""
        Me.CheckBoxZIP.Text = "Backups via ""Zip"" komprimieren"
        Me.CheckBoxZIP.Values.Text = "Backups via ""Zip"" komprimieren"
        '
        'CheckBoxAES
        '
        Me.CheckBoxAES.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxAES.CheckPosition = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
        Me.CheckBoxAES.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxAES.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxAES.Location = New System.Drawing.Point(602, 40)
        Me.CheckBoxAES.Name = "CheckBoxAES"
        Me.CheckBoxAES.Size = New System.Drawing.Size(205, 20)
        Me.CheckBoxAES.TabIndex = 27
        Me.CheckBoxAES.Tag = "\__Backups über ""AES"" verschlüsseln__Encrypt backup files with ""AES"""
        Me.CheckBoxAES.Text = "Backups über ""AES"" verschlüsseln"
        Me.CheckBoxAES.Values.Text = "Backups über ""AES"" verschlüsseln"
        '
        'RadioButton3
        '
        Me.RadioButton3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton3.Location = New System.Drawing.Point(9, 60)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(391, 20)
        Me.RadioButton3.TabIndex = 26
        Me.RadioButton3.Tag = "\__vorrangig FTP-Server, wenn keine Verbindung dann Lokal/Netzwerk__priority FTP s" & _
            "erver, if no connection then local folder/network"
        Me.RadioButton3.Values.Text = "vorrangig FTP-Server, wenn keine Verbindung dann Lokal/Netzwerk"
        '
        'RadioButton2
        '
        Me.RadioButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton2.Location = New System.Drawing.Point(9, 40)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(81, 20)
        Me.RadioButton2.TabIndex = 25
        Me.RadioButton2.Values.Text = "FTP-Server"
        '
        'CheckBoxOwnDir
        '
        Me.CheckBoxOwnDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxOwnDir.CheckPosition = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
        Me.CheckBoxOwnDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxOwnDir.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxOwnDir.Location = New System.Drawing.Point(549, 19)
        Me.CheckBoxOwnDir.Name = "CheckBoxOwnDir"
        Me.CheckBoxOwnDir.Size = New System.Drawing.Size(258, 20)
        Me.CheckBoxOwnDir.TabIndex = 25
        Me.CheckBoxOwnDir.Tag = "\__jede Datenbank in eigenem Ordner sichern__store every database in own folder"
        Me.CheckBoxOwnDir.Text = "jede Datenbank in eigenem Ordner sichern"
        Me.CheckBoxOwnDir.Values.Text = "jede Datenbank in eigenem Ordner sichern"
        '
        'RadioButton1
        '
        Me.RadioButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton1.Location = New System.Drawing.Point(9, 19)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(189, 20)
        Me.RadioButton1.TabIndex = 24
        Me.RadioButton1.Tag = "\__Lokales Dateisystem/Netzwerk__local folder/network"
        Me.RadioButton1.Values.Text = "Lokales Dateisystem/Netzwerk"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PanelPlanung)
        Me.TabPage3.Location = New System.Drawing.Point(4, 19)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(840, 555)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Tag = "\__Planer automatische Ausführung__Schedule Tasks"
        Me.TabPage3.Text = "Planer automatische Ausführung"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PanelPlanung
        '
        Me.PanelPlanung.Controls.Add(Me.GroupBox_Wartung)
        Me.PanelPlanung.Controls.Add(Me.GroupBox_Diff)
        Me.PanelPlanung.Controls.Add(Me.GroupBox_Gesamt)
        Me.PanelPlanung.Location = New System.Drawing.Point(4, 3)
        Me.PanelPlanung.Name = "PanelPlanung"
        Me.PanelPlanung.Size = New System.Drawing.Size(833, 549)
        Me.PanelPlanung.TabIndex = 0
        '
        'GroupBox_Wartung
        '
        Me.GroupBox_Wartung.Controls.Add(Me.Label29)
        Me.GroupBox_Wartung.Controls.Add(Me.GV_Wartung)
        Me.GroupBox_Wartung.Controls.Add(Me.Button_Wartung_Delete)
        Me.GroupBox_Wartung.Controls.Add(Me.Button_Wartung_Edit)
        Me.GroupBox_Wartung.Controls.Add(Me.nud_IndexProz_max)
        Me.GroupBox_Wartung.Controls.Add(Me.nud_IndexProz_min)
        Me.GroupBox_Wartung.Controls.Add(Me.Label49)
        Me.GroupBox_Wartung.Controls.Add(Me.Label50)
        Me.GroupBox_Wartung.Controls.Add(Me.Label51)
        Me.GroupBox_Wartung.Controls.Add(Me.Label52)
        Me.GroupBox_Wartung.Controls.Add(Me.PictureBox_Wartung)
        Me.GroupBox_Wartung.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox_Wartung.Location = New System.Drawing.Point(4, 323)
        Me.GroupBox_Wartung.Name = "GroupBox_Wartung"
        Me.GroupBox_Wartung.Size = New System.Drawing.Size(824, 223)
        Me.GroupBox_Wartung.TabIndex = 18
        Me.GroupBox_Wartung.TabStop = False
        Me.GroupBox_Wartung.Tag = "\__Reindizierung (Datenbanken komprimieren)__Database compaction"
        Me.GroupBox_Wartung.Text = "Reindizierung (Datenbanken komprimieren)"
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Red
        Me.Label29.Location = New System.Drawing.Point(444, 97)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(370, 120)
        Me.Label29.TabIndex = 52
        Me.Label29.Tag = resources.GetString("Label29.Tag")
        Me.Label29.Text = resources.GetString("Label29.Text")
        '
        'GV_Wartung
        '
        Me.GV_Wartung.AllowUserToAddRows = False
        Me.GV_Wartung.AllowUserToDeleteRows = False
        Me.GV_Wartung.AllowUserToResizeColumns = False
        Me.GV_Wartung.AllowUserToResizeRows = False
        Me.GV_Wartung.ColumnHeadersVisible = False
        Me.GV_Wartung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
        Me.GV_Wartung.ContextMenuStrip = Me.ContextMenuStrip4
        Me.GV_Wartung.GridStyles.Style = ComponentFactory.Krypton.Toolkit.DataGridViewStyle.Mixed
        Me.GV_Wartung.GridStyles.StyleBackground = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridBackgroundSheet
        Me.GV_Wartung.GridStyles.StyleColumn = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Wartung.GridStyles.StyleDataCells = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Wartung.GridStyles.StyleRow = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Wartung.HideOuterBorders = True
        Me.GV_Wartung.Location = New System.Drawing.Point(9, 84)
        Me.GV_Wartung.MultiSelect = False
        Me.GV_Wartung.Name = "GV_Wartung"
        Me.GV_Wartung.ReadOnly = True
        Me.GV_Wartung.RowHeadersVisible = False
        Me.GV_Wartung.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GV_Wartung.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GV_Wartung.ShowEditingIcon = False
        Me.GV_Wartung.Size = New System.Drawing.Size(429, 133)
        Me.GV_Wartung.StandardTab = True
        Me.GV_Wartung.TabIndex = 50
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.Frozen = True
        Me.DataGridViewTextBoxColumn3.HeaderText = "Column1"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 24
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.Frozen = True
        Me.DataGridViewTextBoxColumn4.HeaderText = "Column2"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 600
        '
        'Button_Wartung_Delete
        '
        Me.Button_Wartung_Delete.Location = New System.Drawing.Point(582, 52)
        Me.Button_Wartung_Delete.Name = "Button_Wartung_Delete"
        Me.Button_Wartung_Delete.Size = New System.Drawing.Size(232, 30)
        Me.Button_Wartung_Delete.TabIndex = 48
        Me.Button_Wartung_Delete.Tag = "\__Task komplett löschen__delete complete Task"
        Me.Button_Wartung_Delete.Values.Image = My.Resources.Resources.deleteRed16
        Me.Button_Wartung_Delete.Values.Text = "Task komplett löschen"
        '
        'Button_Wartung_Edit
        '
        Me.Button_Wartung_Edit.Location = New System.Drawing.Point(582, 16)
        Me.Button_Wartung_Edit.Name = "Button_Wartung_Edit"
        Me.Button_Wartung_Edit.Size = New System.Drawing.Size(232, 30)
        Me.Button_Wartung_Edit.TabIndex = 47
    End Sub

End Class
