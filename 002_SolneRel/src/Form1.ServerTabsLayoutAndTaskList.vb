Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports System.Security.AccessControl

Imports System.Threading
Imports System.Resources
Imports System.DirectoryServices

Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm


#Region "Designer"


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        '
        'TAB
        '
        Me.TAB.Tag = "\__Verbindung &Testen__&Test connection"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 19)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(840, 555)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Server1"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckedListBoxDB)
        Me.GroupBox2.Controls.Add(Me.CheckBoxSysDB)
        Me.GroupBox2.Controls.Add(Me.CheckBoxAllDB)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 176)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(824, 359)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "\__zu sichernde Datenbanken__Databases to back up"
        Me.GroupBox2.Text = "zu sichernde Datenbanken"
        '
        'CheckedListBoxDB
        '
        Me.CheckedListBoxDB.CheckOnClick = True
        Me.CheckedListBoxDB.FormattingEnabled = True
        Me.CheckedListBoxDB.Location = New System.Drawing.Point(10, 44)
        Me.CheckedListBoxDB.Name = "CheckedListBoxDB"
        Me.CheckedListBoxDB.Size = New System.Drawing.Size(803, 300)
        Me.CheckedListBoxDB.TabIndex = 5
        '
        'CheckBoxSysDB
        '
        Me.CheckBoxSysDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxSysDB.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxSysDB.Location = New System.Drawing.Point(585, 19)
        Me.CheckBoxSysDB.Name = "CheckBoxSysDB"
        Me.CheckBoxSysDB.Size = New System.Drawing.Size(176, 20)
        Me.CheckBoxSysDB.TabIndex = 4
        Me.CheckBoxSysDB.Tag = "\__Systemdatenbanken sichern__backup system databases"
        Me.CheckBoxSysDB.Text = "Systemdatenbanken sichern"
        Me.CheckBoxSysDB.Values.Text = "Systemdatenbanken sichern"
        '
        'CheckBoxAllDB
        '
        Me.CheckBoxAllDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxAllDB.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxAllDB.Location = New System.Drawing.Point(224, 19)
        Me.CheckBoxAllDB.Name = "CheckBoxAllDB"
        Me.CheckBoxAllDB.Size = New System.Drawing.Size(277, 20)
        Me.CheckBoxAllDB.TabIndex = 23
        Me.CheckBoxAllDB.Tag = "\__automatisch alle Benutzerdatenbanken sichern__backup all user databases automat" & _
            "ically"
        Me.CheckBoxAllDB.Text = "automatisch alle Benutzerdatenbanken sichern"
        Me.CheckBoxAllDB.Values.Text = "automatisch alle Benutzerdatenbanken sichern"
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(6, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(133, 20)
        Me.Label5.TabIndex = 22
        Me.Label5.Tag = "\__Benutzerdatenbanken:__non system databases:"
        Me.Label5.Values.Text = "Benutzerdatenbanken:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.L_IP)
        Me.GroupBox1.Controls.Add(Me.BIP)
        Me.GroupBox1.Controls.Add(Me.CBRemote)
        Me.GroupBox1.Controls.Add(Me.KryptonLabel1)
        Me.GroupBox1.Controls.Add(Me.NUD_PORT)
        Me.GroupBox1.Controls.Add(Me.ButtonVDICREATE)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.NUD_TOUT)
        Me.GroupBox1.Controls.Add(Me.ComboBoxInstance)
        Me.GroupBox1.Controls.Add(Me.ButtonDBSettings)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(824, 160)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SQL- Server 1"
        '
        'L_IP
        '
        Me.L_IP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.L_IP.Location = New System.Drawing.Point(473, 82)
        Me.L_IP.Name = "L_IP"
        Me.L_IP.Size = New System.Drawing.Size(32, 20)
        Me.L_IP.TabIndex = 49
        Me.L_IP.Tag = ""
        Me.L_IP.Values.Text = "L_IP"
        '
        'BIP
        '
        Me.BIP.Location = New System.Drawing.Point(398, 82)
        Me.BIP.Name = "BIP"
        Me.BIP.Size = New System.Drawing.Size(69, 25)
        Me.BIP.TabIndex = 48
        Me.BIP.Tag = "\__eigene IP...__own IP..."
        Me.BIP.Values.Text = "eigene IP..."
        '
        'CBRemote
        '
        Me.CBRemote.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CBRemote.Location = New System.Drawing.Point(498, 19)
        Me.CBRemote.Name = "CBRemote"
        Me.CBRemote.Size = New System.Drawing.Size(103, 20)
        Me.CBRemote.TabIndex = 47
        Me.CBRemote.Text = "Remote Server"
        Me.CBRemote.Values.Text = "Remote Server"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KryptonLabel1.Location = New System.Drawing.Point(392, 56)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(124, 20)
        Me.KryptonLabel1.TabIndex = 46
        Me.KryptonLabel1.Tag = ""
        Me.KryptonLabel1.Values.Text = "Remote Backup Port:"
        '
        'NUD_PORT
        '
        Me.NUD_PORT.Location = New System.Drawing.Point(522, 56)
        Me.NUD_PORT.Maximum = New Decimal(New Integer() {9000, 0, 0, 0})
        Me.NUD_PORT.Minimum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NUD_PORT.Name = "NUD_PORT"
        Me.NUD_PORT.Size = New System.Drawing.Size(69, 22)
        Me.NUD_PORT.TabIndex = 45
        Me.NUD_PORT.Value = New Decimal(New Integer() {8000, 0, 0, 0})
        '
        'ButtonVDICREATE
        '
        Me.ButtonVDICREATE.Enabled = False
        Me.ButtonVDICREATE.Location = New System.Drawing.Point(636, 107)
        Me.ButtonVDICREATE.Name = "ButtonVDICREATE"
        Me.ButtonVDICREATE.Size = New System.Drawing.Size(177, 35)
        Me.ButtonVDICREATE.TabIndex = 44
        Me.ButtonVDICREATE.Tag = "\__&Remote Client installieren__Install &Remote Client "
        Me.ButtonVDICREATE.Values.Image = My.Resources.Resources.VDI_Install_16
        Me.ButtonVDICREATE.Values.Text = "&Remote Client installieren"
        '
        'CheckBox1
        '
        Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBox1.Location = New System.Drawing.Point(398, 126)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(236, 20)
        Me.CheckBox1.TabIndex = 43
        Me.CheckBox1.Tag = "\__Windows-Authentifizierung verwenden__Use Windows Authentication"
        Me.CheckBox1.Text = "Windows-Authentifizierung verwenden"
        Me.CheckBox1.Values.Text = "Windows-Authentifizierung verwenden"
        '
        'NUD_TOUT
        '
        Me.NUD_TOUT.Location = New System.Drawing.Point(215, 54)
        Me.NUD_TOUT.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.NUD_TOUT.Name = "NUD_TOUT"
        Me.NUD_TOUT.Size = New System.Drawing.Size(69, 22)
        Me.NUD_TOUT.TabIndex = 42
        Me.NUD_TOUT.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ComboBoxInstance
        '
        Me.ComboBoxInstance.DropDownWidth = 300
        Me.ComboBoxInstance.Location = New System.Drawing.Point(167, 19)
        Me.ComboBoxInstance.Name = "ComboBoxInstance"
        Me.ComboBoxInstance.Size = New System.Drawing.Size(323, 21)
        Me.ComboBoxInstance.TabIndex = 40
        Me.ComboBoxInstance.Text = "KryptonComboBox1"
        '
        'ButtonDBSettings
        '
        Me.ButtonDBSettings.AutoSize = True
        Me.ButtonDBSettings.Location = New System.Drawing.Point(607, 63)
        Me.ButtonDBSettings.MinimumSize = New System.Drawing.Size(206, 38)
        Me.ButtonDBSettings.Name = "ButtonDBSettings"
        Me.ButtonDBSettings.Size = New System.Drawing.Size(206, 38)
        Me.ButtonDBSettings.TabIndex = 35
        Me.ButtonDBSettings.Tag = "\__Einstellungen übernehmen__Apply settings"
        Me.ButtonDBSettings.Values.Text = "Einstellungen übernehmen"
        '
        'Button1
        '
        Me.Button1.AutoSize = True
        Me.Button1.Location = New System.Drawing.Point(607, 19)
        Me.Button1.MinimumSize = New System.Drawing.Size(206, 38)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(206, 38)
        Me.Button1.TabIndex = 34
        Me.Button1.Tag = "\__Verbindung &Testen__&Test connection"
        Me.Button1.Values.Image = My.Resources.Resources.NET04
        Me.Button1.Values.Text = "Verbindung &Testen"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(13, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 20)
        Me.Label1.TabIndex = 19
        Me.Label1.Values.Text = "DATABASE Server:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(167, 90)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(215, 20)
        Me.TextBox1.TabIndex = 5
        Me.TextBox1.Text = "TextBox1"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(167, 123)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox2.Size = New System.Drawing.Size(215, 20)
        Me.TextBox2.TabIndex = 6
        Me.TextBox2.Text = "TextBox2"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 20)
        Me.Label2.TabIndex = 21
        Me.Label2.Tag = "\__Benutzer Name:__User ID:"
        Me.Label2.Values.Text = "Benutzer Name:"
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(11, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 20)
        Me.Label3.TabIndex = 23
        Me.Label3.Tag = "\__Benutzer Passwort:__User password:"
        Me.Label3.Values.Text = "Benutzer Passwort:"
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(13, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(175, 20)
        Me.Label4.TabIndex = 25
        Me.Label4.Tag = "\__Command Timeout (Minuten):__Command Timeout (minutes):"
        Me.Label4.Values.Text = "Command Timeout (Minuten):"
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.PanelServer2)
        Me.TabPage7.Location = New System.Drawing.Point(4, 19)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(840, 555)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Server2"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'PanelServer2
        '
        Me.PanelServer2.Controls.Add(Me.GroupBox11)
        Me.PanelServer2.Controls.Add(Me.GroupBox10)
        Me.PanelServer2.Location = New System.Drawing.Point(4, 1)
        Me.PanelServer2.Name = "PanelServer2"
        Me.PanelServer2.Size = New System.Drawing.Size(833, 551)
        Me.PanelServer2.TabIndex = 23
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.L_IP_1)
        Me.GroupBox11.Controls.Add(Me.BIP_1)
        Me.GroupBox11.Controls.Add(Me.CBRemote_1)
        Me.GroupBox11.Controls.Add(Me.KryptonLabel2)
        Me.GroupBox11.Controls.Add(Me.NUD_PORT_1)
        Me.GroupBox11.Controls.Add(Me.ButtonVDICREATE_1)
        Me.GroupBox11.Controls.Add(Me.NUD_TOUT_1)
        Me.GroupBox11.Controls.Add(Me.ComboBoxInstance_1)
        Me.GroupBox11.Controls.Add(Me.ButtonDBSettings_1)
        Me.GroupBox11.Controls.Add(Me.Button1_1)
        Me.GroupBox11.Controls.Add(Me.Label35)
        Me.GroupBox11.Controls.Add(Me.TextBox1_1)
        Me.GroupBox11.Controls.Add(Me.TextBox2_1)
        Me.GroupBox11.Controls.Add(Me.Label36)
        Me.GroupBox11.Controls.Add(Me.Label37)
        Me.GroupBox11.Controls.Add(Me.Label38)
        Me.GroupBox11.Controls.Add(Me.CheckBox1_1)
        Me.GroupBox11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox11.Location = New System.Drawing.Point(4, 9)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(824, 160)
        Me.GroupBox11.TabIndex = 21
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "SQL- Server 2"
        '
        'L_IP_1
        '
        Me.L_IP_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.L_IP_1.Location = New System.Drawing.Point(473, 82)
        Me.L_IP_1.Name = "L_IP_1"
        Me.L_IP_1.Size = New System.Drawing.Size(89, 20)
        Me.L_IP_1.TabIndex = 51
        Me.L_IP_1.Tag = ""
        Me.L_IP_1.Values.Text = "KryptonLabel5"
        '
        'BIP_1
        '
        Me.BIP_1.Location = New System.Drawing.Point(398, 82)
        Me.BIP_1.Name = "BIP_1"
        Me.BIP_1.Size = New System.Drawing.Size(69, 25)
        Me.BIP_1.TabIndex = 50
        Me.BIP_1.Tag = "\__eigene IP...__own IP..."
        Me.BIP_1.Values.Text = "eigene IP..."
        '
        'CBRemote_1
        '
        Me.CBRemote_1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CBRemote_1.Location = New System.Drawing.Point(498, 19)
        Me.CBRemote_1.Name = "CBRemote_1"
        Me.CBRemote_1.Size = New System.Drawing.Size(103, 20)
        Me.CBRemote_1.TabIndex = 48
        Me.CBRemote_1.Text = "Remote Server"
        Me.CBRemote_1.Values.Text = "Remote Server"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KryptonLabel2.Location = New System.Drawing.Point(392, 56)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(124, 20)
        Me.KryptonLabel2.TabIndex = 47
        Me.KryptonLabel2.Tag = ""
        Me.KryptonLabel2.Values.Text = "Remote Backup Port:"
        '
        'NUD_PORT_1
        '
        Me.NUD_PORT_1.Location = New System.Drawing.Point(522, 56)
        Me.NUD_PORT_1.Maximum = New Decimal(New Integer() {9000, 0, 0, 0})
        Me.NUD_PORT_1.Minimum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NUD_PORT_1.Name = "NUD_PORT_1"
        Me.NUD_PORT_1.Size = New System.Drawing.Size(69, 22)
        Me.NUD_PORT_1.TabIndex = 46
        Me.NUD_PORT_1.Value = New Decimal(New Integer() {8000, 0, 0, 0})
        '
        'ButtonVDICREATE_1
        '
        Me.ButtonVDICREATE_1.Enabled = False
        Me.ButtonVDICREATE_1.Location = New System.Drawing.Point(636, 107)
        Me.ButtonVDICREATE_1.Name = "ButtonVDICREATE_1"
        Me.ButtonVDICREATE_1.Size = New System.Drawing.Size(177, 35)
        Me.ButtonVDICREATE_1.TabIndex = 45
        Me.ButtonVDICREATE_1.Tag = "\__&Remote Client installieren__Install &Remote Client "
        Me.ButtonVDICREATE_1.Values.Image = My.Resources.Resources.VDI_Install_16
        Me.ButtonVDICREATE_1.Values.Text = "&Remote Client installieren"
        '
        'NUD_TOUT_1
        '
        Me.NUD_TOUT_1.Location = New System.Drawing.Point(215, 54)
        Me.NUD_TOUT_1.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.NUD_TOUT_1.Name = "NUD_TOUT_1"
        Me.NUD_TOUT_1.Size = New System.Drawing.Size(69, 22)
        Me.NUD_TOUT_1.TabIndex = 43
        Me.NUD_TOUT_1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ComboBoxInstance_1
        '
        Me.ComboBoxInstance_1.DropDownWidth = 300
        Me.ComboBoxInstance_1.Location = New System.Drawing.Point(167, 19)
        Me.ComboBoxInstance_1.Name = "ComboBoxInstance_1"
        Me.ComboBoxInstance_1.Size = New System.Drawing.Size(323, 21)
        Me.ComboBoxInstance_1.TabIndex = 40
        Me.ComboBoxInstance_1.Text = "KryptonComboBox1"
        '
        'ButtonDBSettings_1
        '
        Me.ButtonDBSettings_1.AutoSize = True
        Me.ButtonDBSettings_1.Location = New System.Drawing.Point(607, 63)
        Me.ButtonDBSettings_1.Name = "ButtonDBSettings_1"
        Me.ButtonDBSettings_1.Size = New System.Drawing.Size(206, 38)
        Me.ButtonDBSettings_1.TabIndex = 36
        Me.ButtonDBSettings_1.Tag = "\__Einstellungen übernehmen__Apply settings"
        Me.ButtonDBSettings_1.Values.Text = "Einstellungen übernehmen"
        '
        'Button1_1
        '
        Me.Button1_1.AutoSize = True
        Me.Button1_1.Location = New System.Drawing.Point(607, 19)
        Me.Button1_1.Name = "Button1_1"
        Me.Button1_1.Size = New System.Drawing.Size(206, 38)
        Me.Button1_1.TabIndex = 35
        Me.Button1_1.Tag = "\__Verbindung &Testen__&Test connection"
        Me.Button1_1.Values.Image = My.Resources.Resources.NET04
        Me.Button1_1.Values.Text = "Verbindung &Testen"
        '
        'Label35
        '
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(13, 19)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(110, 20)
        Me.Label35.TabIndex = 19
        Me.Label35.Values.Text = "DATABASE Server:"
        '
        'TextBox1_1
        '
        Me.TextBox1_1.Location = New System.Drawing.Point(167, 90)
        Me.TextBox1_1.Name = "TextBox1_1"
        Me.TextBox1_1.Size = New System.Drawing.Size(215, 20)
        Me.TextBox1_1.TabIndex = 5
        Me.TextBox1_1.Text = "TextBox5"
        '
        'TextBox2_1
        '
        Me.TextBox2_1.Location = New System.Drawing.Point(167, 123)
        Me.TextBox2_1.Name = "TextBox2_1"
        Me.TextBox2_1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox2_1.Size = New System.Drawing.Size(215, 20)
        Me.TextBox2_1.TabIndex = 6
        Me.TextBox2_1.Text = "TextBox6"
        '
        'Label36
        '
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label36.Location = New System.Drawing.Point(12, 90)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(97, 20)
        Me.Label36.TabIndex = 21
        Me.Label36.Tag = "\__Benutzer Name:__User ID:"
        Me.Label36.Values.Text = "Benutzer Name:"
        '
        'Label37
        '
        Me.Label37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label37.Location = New System.Drawing.Point(11, 123)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(113, 20)
        Me.Label37.TabIndex = 23
        Me.Label37.Tag = "\__Benutzer Passwort:__User password:"
        Me.Label37.Values.Text = "Benutzer Passwort:"
        '
        'Label38
        '
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label38.Location = New System.Drawing.Point(13, 56)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(175, 20)
        Me.Label38.TabIndex = 25
        Me.Label38.Tag = "\__Command Timeout (Minuten):__Command Timeout (minutes):"
        Me.Label38.Values.Text = "Command Timeout (Minuten):"
        '
        'CheckBox1_1
        '
        Me.CheckBox1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1_1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBox1_1.Location = New System.Drawing.Point(398, 126)
        Me.CheckBox1_1.Name = "CheckBox1_1"
        Me.CheckBox1_1.Size = New System.Drawing.Size(236, 20)
        Me.CheckBox1_1.TabIndex = 8
        Me.CheckBox1_1.Tag = "\__Windows-Authentifizierung verwenden__Use Windows Authentication"
        Me.CheckBox1_1.Text = "Windows-Authentifizierung verwenden"
        Me.CheckBox1_1.Values.Text = "Windows-Authentifizierung verwenden"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.CheckBoxAllDB_1)
        Me.GroupBox10.Controls.Add(Me.Label34)
        Me.GroupBox10.Controls.Add(Me.CheckedListBoxDB_1)
        Me.GroupBox10.Controls.Add(Me.CheckBoxSysDB_1)
        Me.GroupBox10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox10.Location = New System.Drawing.Point(4, 175)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(824, 359)
        Me.GroupBox10.TabIndex = 22
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Tag = "\__zu sichernde Datenbanken__Databases to back up"
        Me.GroupBox10.Text = "zu sichernde Datenbanken"
        '
        'CheckBoxAllDB_1
        '
        Me.CheckBoxAllDB_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxAllDB_1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxAllDB_1.Location = New System.Drawing.Point(224, 19)
        Me.CheckBoxAllDB_1.Name = "CheckBoxAllDB_1"
        Me.CheckBoxAllDB_1.Size = New System.Drawing.Size(277, 20)
        Me.CheckBoxAllDB_1.TabIndex = 24
        Me.CheckBoxAllDB_1.Tag = "\__automatisch alle Benutzerdatenbanken sichern__backup all user databases automat" & _
            "ically"
        Me.CheckBoxAllDB_1.Text = "automatisch alle Benutzerdatenbanken sichern"
        Me.CheckBoxAllDB_1.Values.Text = "automatisch alle Benutzerdatenbanken sichern"
        '
        'Label34
        '
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(6, 19)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(133, 20)
        Me.Label34.TabIndex = 22
        Me.Label34.Tag = "\__Benutzerdatenbanken:__non system databases:"
        Me.Label34.Values.Text = "Benutzerdatenbanken:"
        '
        'CheckedListBoxDB_1
        '
        Me.CheckedListBoxDB_1.CheckOnClick = True
        Me.CheckedListBoxDB_1.FormattingEnabled = True
        Me.CheckedListBoxDB_1.Location = New System.Drawing.Point(10, 44)
        Me.CheckedListBoxDB_1.Name = "CheckedListBoxDB_1"
        Me.CheckedListBoxDB_1.Size = New System.Drawing.Size(803, 300)
        Me.CheckedListBoxDB_1.TabIndex = 5
        '
        'CheckBoxSysDB_1
        '
        Me.CheckBoxSysDB_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxSysDB_1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxSysDB_1.Location = New System.Drawing.Point(585, 19)
        Me.CheckBoxSysDB_1.Name = "CheckBoxSysDB_1"
        Me.CheckBoxSysDB_1.Size = New System.Drawing.Size(176, 20)
        Me.CheckBoxSysDB_1.TabIndex = 4
        Me.CheckBoxSysDB_1.Tag = "\__Systemdatenbanken sichern__backup system databases"
        Me.CheckBoxSysDB_1.Text = "Systemdatenbanken sichern"
        Me.CheckBoxSysDB_1.Values.Text = "Systemdatenbanken sichern"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.PanelServer3)
        Me.TabPage6.Location = New System.Drawing.Point(4, 19)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(840, 555)
        Me.TabPage6.TabIndex = 7
        Me.TabPage6.Text = "Server3"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'PanelServer3
        '
        Me.PanelServer3.Controls.Add(Me.GroupBox4)
        Me.PanelServer3.Controls.Add(Me.GroupBox15)
        Me.PanelServer3.Location = New System.Drawing.Point(4, 1)
        Me.PanelServer3.Name = "PanelServer3"
        Me.PanelServer3.Size = New System.Drawing.Size(833, 551)
        Me.PanelServer3.TabIndex = 24
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.L_IP_2)
        Me.GroupBox4.Controls.Add(Me.BIP_2)
        Me.GroupBox4.Controls.Add(Me.CBRemote_2)
        Me.GroupBox4.Controls.Add(Me.KryptonLabel3)
        Me.GroupBox4.Controls.Add(Me.NUD_PORT_2)
        Me.GroupBox4.Controls.Add(Me.ButtonVDICREATE_2)
        Me.GroupBox4.Controls.Add(Me.NUD_TOUT_2)
        Me.GroupBox4.Controls.Add(Me.ComboBoxInstance_2)
        Me.GroupBox4.Controls.Add(Me.ButtonDBSettings_2)
        Me.GroupBox4.Controls.Add(Me.Button1_2)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.TextBox1_2)
        Me.GroupBox4.Controls.Add(Me.TextBox2_2)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.CheckBox1_2)
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(4, 9)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(824, 160)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "SQL- Server 3"
        '
        'L_IP_2
        '
        Me.L_IP_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.L_IP_2.Location = New System.Drawing.Point(473, 82)
        Me.L_IP_2.Name = "L_IP_2"
        Me.L_IP_2.Size = New System.Drawing.Size(89, 20)
        Me.L_IP_2.TabIndex = 51
        Me.L_IP_2.Tag = ""
        Me.L_IP_2.Values.Text = "KryptonLabel6"
        '
        'BIP_2
        '
        Me.BIP_2.Location = New System.Drawing.Point(398, 82)
        Me.BIP_2.Name = "BIP_2"
        Me.BIP_2.Size = New System.Drawing.Size(69, 25)
        Me.BIP_2.TabIndex = 50
        Me.BIP_2.Tag = "\__eigene IP...__own IP..."
        Me.BIP_2.Values.Text = "eigene IP..."
        '
        'CBRemote_2
        '
        Me.CBRemote_2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CBRemote_2.Location = New System.Drawing.Point(498, 19)
        Me.CBRemote_2.Name = "CBRemote_2"
        Me.CBRemote_2.Size = New System.Drawing.Size(103, 20)
        Me.CBRemote_2.TabIndex = 48
        Me.CBRemote_2.Text = "Remote Server"
        Me.CBRemote_2.Values.Text = "Remote Server"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KryptonLabel3.Location = New System.Drawing.Point(392, 56)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(124, 20)
        Me.KryptonLabel3.TabIndex = 47
        Me.KryptonLabel3.Tag = ""
        Me.KryptonLabel3.Values.Text = "Remote Backup Port:"
        '
        'NUD_PORT_2
        '
        Me.NUD_PORT_2.Location = New System.Drawing.Point(522, 56)
        Me.NUD_PORT_2.Maximum = New Decimal(New Integer() {9000, 0, 0, 0})
        Me.NUD_PORT_2.Minimum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NUD_PORT_2.Name = "NUD_PORT_2"
        Me.NUD_PORT_2.Size = New System.Drawing.Size(69, 22)
        Me.NUD_PORT_2.TabIndex = 46
        Me.NUD_PORT_2.Value = New Decimal(New Integer() {8000, 0, 0, 0})
        '
        'ButtonVDICREATE_2
        '
        Me.ButtonVDICREATE_2.Enabled = False
        Me.ButtonVDICREATE_2.Location = New System.Drawing.Point(636, 107)
        Me.ButtonVDICREATE_2.Name = "ButtonVDICREATE_2"
        Me.ButtonVDICREATE_2.Size = New System.Drawing.Size(177, 35)
        Me.ButtonVDICREATE_2.TabIndex = 45
        Me.ButtonVDICREATE_2.Tag = "\__&Remote Client installieren__Install &Remote Client "
        Me.ButtonVDICREATE_2.Values.Image = My.Resources.Resources.VDI_Install_16
        Me.ButtonVDICREATE_2.Values.Text = "&Remote Client installieren"
        '
        'NUD_TOUT_2
        '
        Me.NUD_TOUT_2.Location = New System.Drawing.Point(215, 54)
        Me.NUD_TOUT_2.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.NUD_TOUT_2.Name = "NUD_TOUT_2"
        Me.NUD_TOUT_2.Size = New System.Drawing.Size(69, 22)
        Me.NUD_TOUT_2.TabIndex = 43
        Me.NUD_TOUT_2.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ComboBoxInstance_2
        '
        Me.ComboBoxInstance_2.DropDownWidth = 300
        Me.ComboBoxInstance_2.Location = New System.Drawing.Point(167, 19)
        Me.ComboBoxInstance_2.Name = "ComboBoxInstance_2"
        Me.ComboBoxInstance_2.Size = New System.Drawing.Size(323, 21)
        Me.ComboBoxInstance_2.TabIndex = 39
        Me.ComboBoxInstance_2.Text = "KryptonComboBox1"
        '
        'ButtonDBSettings_2
        '
        Me.ButtonDBSettings_2.AutoSize = True
        Me.ButtonDBSettings_2.Location = New System.Drawing.Point(607, 63)
        Me.ButtonDBSettings_2.Name = "ButtonDBSettings_2"
        Me.ButtonDBSettings_2.Size = New System.Drawing.Size(206, 38)
        Me.ButtonDBSettings_2.TabIndex = 38
        Me.ButtonDBSettings_2.Tag = "\__Einstellungen übernehmen__Apply settings"
        Me.ButtonDBSettings_2.Values.Text = "Einstellungen übernehmen"
        '
        'Button1_2
        '
        Me.Button1_2.AutoSize = True
        Me.Button1_2.Location = New System.Drawing.Point(607, 19)
        Me.Button1_2.Name = "Button1_2"
        Me.Button1_2.Size = New System.Drawing.Size(206, 38)
        Me.Button1_2.TabIndex = 37
        Me.Button1_2.Tag = "\__Verbindung &Testen__&Test connection"
        Me.Button1_2.Values.Image = My.Resources.Resources.NET04
        Me.Button1_2.Values.Text = "Verbindung &Testen"
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(13, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(110, 20)
        Me.Label10.TabIndex = 19
        Me.Label10.Values.Text = "DATABASE Server:"
        '
        'TextBox1_2
        '
        Me.TextBox1_2.Location = New System.Drawing.Point(167, 90)
        Me.TextBox1_2.Name = "TextBox1_2"
        Me.TextBox1_2.Size = New System.Drawing.Size(215, 20)
        Me.TextBox1_2.TabIndex = 5
        Me.TextBox1_2.Text = "TextBox5"
        '
        'TextBox2_2
        '
        Me.TextBox2_2.Location = New System.Drawing.Point(167, 123)
        Me.TextBox2_2.Name = "TextBox2_2"
        Me.TextBox2_2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox2_2.Size = New System.Drawing.Size(215, 20)
        Me.TextBox2_2.TabIndex = 6
        Me.TextBox2_2.Text = "TextBox6"
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(12, 90)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(97, 20)
        Me.Label11.TabIndex = 21
        Me.Label11.Tag = "\__Benutzer Name:__User ID:"
        Me.Label11.Values.Text = "Benutzer Name:"
        '
        'Label15
        '
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(11, 123)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(113, 20)
        Me.Label15.TabIndex = 23
        Me.Label15.Tag = "\__Benutzer Passwort:__User password:"
        Me.Label15.Values.Text = "Benutzer Passwort:"
        '
        'Label16
        '
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(13, 56)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(175, 20)
        Me.Label16.TabIndex = 25
        Me.Label16.Tag = "\__Command Timeout (Minuten):__Command Timeout (minutes):"
        Me.Label16.Values.Text = "Command Timeout (Minuten):"
        '
        'CheckBox1_2
        '
        Me.CheckBox1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1_2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBox1_2.Location = New System.Drawing.Point(398, 126)
        Me.CheckBox1_2.Name = "CheckBox1_2"
        Me.CheckBox1_2.Size = New System.Drawing.Size(236, 20)
        Me.CheckBox1_2.TabIndex = 8
        Me.CheckBox1_2.Tag = "\__Windows-Authentifizierung verwenden__Use Windows Authentication"
        Me.CheckBox1_2.Text = "Windows-Authentifizierung verwenden"
        Me.CheckBox1_2.Values.Text = "Windows-Authentifizierung verwenden"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.CheckBoxAllDB_2)
        Me.GroupBox15.Controls.Add(Me.Label22)
        Me.GroupBox15.Controls.Add(Me.CheckedListBoxDB_2)
        Me.GroupBox15.Controls.Add(Me.CheckBoxSysDB_2)
        Me.GroupBox15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox15.Location = New System.Drawing.Point(4, 175)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(824, 359)
        Me.GroupBox15.TabIndex = 22
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Tag = "\__zu sichernde Datenbanken__Databases to back up"
        Me.GroupBox15.Text = "zu sichernde Datenbanken"
        '
        'CheckBoxAllDB_2
        '
        Me.CheckBoxAllDB_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxAllDB_2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.CheckBoxAllDB_2.Location = New System.Drawing.Point(224, 19)
        Me.CheckBoxAllDB_2.Name = "CheckBoxAllDB_2"
        Me.CheckBoxAllDB_2.Size = New System.Drawing.Size(277, 20)
        Me.CheckBoxAllDB_2.TabIndex = 24
        Me.CheckBoxAllDB_2.Tag = "\__automatisch alle Benutzerdatenbanken sichern__backup all user databases automat" & _
            "ically"
        Me.CheckBoxAllDB_2.Text = "automatisch alle Benutzerdatenbanken sichern"
        Me.CheckBoxAllDB_2.Values.Text = "automatisch alle Benutzerdatenbanken sichern"
    End Sub
#End Region

    ''' <summary>
    ''' The scheduled tasks: each starts this program with full, diff or wartung (the argument that
    ''' Sub Main hands to ScheduledFunctions); index 0 to 2 as the groups on the tab.
    ''' </summary>
    Private ReadOnly TaskArg() As String = {"full", "diff", "wartung"}

    ''' <summary>
    ''' Produces the scheduler name as PNAME, an underscore and the argument, so i = 1 gives PNAME
    ''' &amp; "_diff". Listing, editing and deleting all look tasks up by this name, so tasks
    ''' registered under any other name are not found.
    ''' </summary>
    Private Function TaskName(ByVal i As Integer) As String
        Return PNAME & "_" & TaskArg(i)
    End Function

    ''' <summary>
    ''' Which task a button, grid or grid menu item belongs to: by its group, or by the Tag (x, y, z)
    ''' of the grid's context menu.
    ''' </summary>
    Private Function TaskNr(ByVal sender As Object) As Integer
        ' A menu item is mapped by its owning menu's Tag: "y" gives 1. Any other letter gives -1.
        If TypeOf sender Is ToolStripItem Then Return "xyz".IndexOf(CStr(CType(sender, ToolStripItem).Owner.Tag))
        ' A button or grid is mapped by its direct parent's position in this array, so a grid in
        ' GroupBox_Wartung gives 2. A control nested one level deeper gives -1.
        Return Array.IndexOf(New Control() {GroupBox_Gesamt, GroupBox_Diff, GroupBox_Wartung}, CType(sender, Control).Parent)
    End Function

    ''' <summary>
    ''' Lists each task's schedule in its grid and shows whether it is active.
    ''' </summary>
    Private Sub ZeigeTasks()
        ' These three arrays follow the index order of TaskArg: 0 full, 1 diff, 2 wartung.
        Dim GV() As DataGridView = {GV_Gesamt, GV_Diff, GV_Wartung}
        Dim PB() As PictureBox = {PictureBox_Gesamt, PictureBox_Diff, PictureBox_Wartung}
        Dim Keine() As String = {"keineGesamtsicherung", "keineDifferentielleSicherung", "keineDatenbankwartung"}
        Try
            Using ts As New TaskService
                For i As Integer = 0 To 2
                    Dim t = ts.GetTask(TaskName(i))
                    ' The grid is cleared first because this runs again after every edit and
                    ' delete; without it, rows would pile up.
                    GV(i).Rows.Clear()
                    If t IsNot Nothing Then
                        For Each tr In t.Definition.Triggers
                            ' The count is taken before the add, so the rows are numbered 1, 2, 3.
                            GV(i).Rows.Add(GV(i).Rows.Count + 1, tr.ToString)
                        Next
                    End If
                    ' A missing task, or one with no triggers, still gets a single row with a
                    ' blank number and the localized "none" text.
                    If GV(i).Rows.Count = 0 Then GV(i).Rows.Add("", GetResstring(Keine(i)))
                    ' The enabled image appears only when the task exists and is enabled.
                    PB(i).Image = If(t IsNot Nothing AndAlso t.Enabled, My.Resources.schedul_enabled, My.Resources.schedul_disabled)
                Next
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Registers the task under the account chosen in LoginForm; a new one runs daily.
    ''' </summary>
    Private Sub TaskBearbeiten(ByVal i As Integer)
        Dim L As New LoginForm
        ' Cancelling the dialog registers nothing, but the grids are still refreshed below.
        If L.ShowDialog(Me) = DialogResult.OK Then
            Try
                Using ts As New TaskService
                    Dim t = ts.GetTask(TaskName(i))
                    ' An existing task keeps its own triggers and action; only its description and
                    ' account are replaced.
                    Dim td As TaskDefinition = If(t Is Nothing, ts.NewTask, t.Definition)
                    If t Is Nothing Then
                        ' Choose is 1-based, hence i + 1. It starts full at 22:00, diff at 12:00
                        ' and wartung at 03:00 today.
                        td.Triggers.Add(New DailyTrigger With {.StartBoundary = Today.AddHours(Choose(i + 1, 22, 12, 3))})
                        td.Actions.Add(New ExecAction(Application.ExecutablePath, TaskArg(i), Application.StartupPath))
                    End If
                    td.RegistrationInfo.Description = GetResstring("Task_comment_" & TaskArg(i), PNAME)
                    ' The first radio button runs the task as SYSTEM with no password. Otherwise
                    ' it uses the trimmed user name and the password exactly as typed.
                    If L.RadioButton1.Checked Then
                        ts.RootFolder.RegisterTaskDefinition(TaskName(i), td, TaskCreation.CreateOrUpdate, "SYSTEM", Nothing, TaskLogonType.ServiceAccount)
                    Else
                        ts.RootFolder.RegisterTaskDefinition(TaskName(i), td, TaskCreation.CreateOrUpdate, L.UsernameTextBox.Text.Trim, L.PasswordTextBox.Text, TaskLogonType.Password)
                    End If
                End Using
            Catch ex As UnauthorizedAccessException
                MyMessagebox.Show(GetResstring("Task_norights"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End Try
        End If
        L.Dispose()
        ZeigeTasks()
    End Sub

    Private Sub TaskLöschen(ByVal i As Integer)
        Try
            Using ts As New TaskService
                ' Passing False means a task that does not exist is not reported as an error.
                ts.RootFolder.DeleteTask(TaskName(i), False)
            End Using
        Catch ex As UnauthorizedAccessException
            MyMessagebox.Show(GetResstring("Task_norights"), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
        ZeigeTasks()
    End Sub

    Private Sub Button_Gesamt_Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        Button_Gesamt_Edit.Click, Button_Diff_Edit.Click, Button_Wartung_Edit.Click, _
        GV_Gesamt.CellMouseDoubleClick, GV_Diff.CellMouseDoubleClick, GV_Wartung.CellMouseDoubleClick, _
        ToolStripMenuItem3.Click, ToolStripMenuItem2.Click, ToolStripMenuItem5.Click, ToolStripMenuItem6.Click, ToolStripMenuItem8.Click, ToolStripMenuItem9.Click
        ' Edit buttons, grid double-clicks and context menu items all share this handler; TaskNr
        ' turns the sender into the task index.
        TaskBearbeiten(TaskNr(sender))
    End Sub

    Private Sub Button_Gesamt_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        Button_Gesamt_Delete.Click, Button_Diff_Delete.Click, Button_Wartung_Delete.Click, _
        ToolStripMenuItem4.Click, ToolStripMenuItem7.Click, ToolStripMenuItem10.Click
        TaskLöschen(TaskNr(sender))
    End Sub


End Class
