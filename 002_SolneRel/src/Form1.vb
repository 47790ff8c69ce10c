' The main window of a tray program: it shows the saved settings, edits them and tests them, and
' starts the backup, maintenance and restore actions. Closing the window only hides it to the
' tray. The end command first sets STOPSOFORT so that the close goes through. The four server tabs
' share one handler per action. Each handler finds the tab from the sender's position in an array
' and uses the same position in parallel control arrays, so those arrays must list the tabs in the
' same order. Settings live in the shared DB_CONN and are saved through SichernDBopt. Loading runs
' design, then language, then LadenDBopt.
Imports System.Security.Cryptography
Imports ComponentFactory.Krypton.Toolkit
Imports System.Security.Principal
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.ComponentModel
Imports System.Web
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Tamir
Imports Tamir.SharpSsh
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits KryptonForm

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuItem_show As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem_SaveDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_RestoreDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_RestoreDBOther As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem_Wartung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_Info As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem_end As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents MenuItem_SaveDB1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_RestoreDB1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_RestoreDBOther1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem_Wartung1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonTray As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonKey As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDDB_lang As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem_Deutsch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_English As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents TAB As CustomTabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxAllDB As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Label5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents CheckBoxSysDB As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents TextBox1 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents TextBox2 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents PanelServer2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label35 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents TextBox1_1 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents TextBox2_1 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Label36 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label37 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Label38 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents CheckBox1_1 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Button_Diff_Edit As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents GV_Wartung As ComponentFactory.Krypton.Toolkit.KryptonDataGridView
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip4 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonVDICREATE As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonVDICREATE_1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonVDICREATE_2 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonVDICREATE_3 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents NUD_PORT As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents NUD_PORT_1 As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents NUD_PORT_2 As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents NUD_PORT_3 As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
    Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents SuchenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AufUpdateÜberprüfenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Button6 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Label7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents LBPATHS As ComponentFactory.Krypton.Toolkit.KryptonListBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents CBRemote As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents CBRemote_1 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents CBRemote_2 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents CBRemote_3 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents BIP As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents L_IP As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents L_IP_1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents BIP_1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents L_IP_2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents BIP_2 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents L_IP_3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents BIP_3 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents CheckedListBoxDB As ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox

    Public SMSG As Boolean

#Region "Globale Variablen"

    Dim Änderung As Boolean
    ''' <summary>
    ''' Set when the user picks another language, so the choice counts as an unsaved change.
    ''' </summary>
    Dim ÄnderungLang As Boolean
    Dim ÄnderungDB As Boolean
    Dim ÄnderungDB_1 As Boolean
    Dim ÄnderungDB_2 As Boolean
    Dim ÄnderungDB_3 As Boolean

    ''' <summary>
    ''' Set only by the end command just before Close; while False, a user close is turned into
    ''' hiding to the tray.
    ''' </summary>
    Dim STOPSOFORT As Boolean
    Dim SCHEDULAPIVERSION As Integer

    Dim WB As System.Windows.Forms.WebBrowser


    Dim DBname As String

#End Region

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Design and captions come before LadenDBopt, so the status line written by Sprache is in
        ' place when the connection state is checked below.
        setDesignload(Me)
        Sprache()
        NotifyIcon1.Icon = My.Resources.service
        LadenDBopt()
        ' Replaces the status text only when DB_CONN reports no connection and a server name is
        ' set; with an empty server name the missing connection stays silent.
        If DB_CONN.NoConnection And DB_CONN.ServerName.Trim <> "" Then ToolStripStatusLabel1.Text = GetResstring("load_con_err", DB_CONN.ServerName.Trim)
    End Sub

    ''' <summary>
    ''' Captions of the window and its menus in the current language, and the texts set in code.
    ''' </summary>
    Private Sub Sprache()
        ' The context menus are passed separately because they are not children of the form's
        ' Controls collection and would otherwise keep their old captions.
        SetLanguage(Me, ContextMenuStrip1, ContextMenuStrip2, ContextMenuStrip3, ContextMenuStrip4)
        Me.Text = MNAME
        ' The button shows the flag of the other language, the one a click switches to: while
        ' Deutsch is active it shows the UK flag.
        ToolStripDDB_lang.Image = IIf(Lang = Language.Deutsch, My.Resources.uk_flag_16, My.Resources.german_flag_16)
        ToolStripStatusLabel1.Text = GetResstring("Status_Text", MNAME, SystemInformation.ComputerName.Trim)
        ' NotifyIcon text is limited to 63 characters in the .NET Framework and a longer value
        ' throws, so the status text is cut to fit.
        NotifyIcon1.Text = Strings.Left(ToolStripStatusLabel1.Text, 63)
        ZeigeTasks()
    End Sub

    ''' <summary>
    ''' Started with "hide" the window goes to the tray at once; otherwise the licence key dialog
    ''' opens while SHOWSN is set.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Hiding in Shown, after the first display, takes effect; a Hide during Load would be
        ' undone when the form is shown. The window stays reachable through the tray icon.
        If HideForm Then
            Me.Hide()
        ElseIf DB_CONN.SHOWSN Then
            ' Clicking the button in code runs the same handler, so the reload after OK behaves
            ' exactly as if the user had clicked it.
            ToolStripButtonKey.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Closing the window only hides it to the tray, unless the program is being ended.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Example: the user clicks X, so CloseReason is UserClosing and STOPSOFORT is False; the
        ' close is cancelled and the tray path runs, which asks about saving first. Shutdown,
        ' Application.Exit or the end command fall to Else.
        If Not STOPSOFORT And e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            ToolStripButtonTray.PerformClick()
        Else
            ' Removing the tray icon before the process ends keeps a stale icon from staying in
            ' the notification area.
            NotifyIcon1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows in the tray icon the state that the scheduled runs leave (1 warning, 2 error).
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The state is read from HKLM under Keyfirst & "ERRMSG" and is "0" when absent. Values
        ' other than "1" and "2" change nothing, so once the warning or error icon is set, this
        ' handler does not switch it back.
        Select Case CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "ERRMSG", "STATE", "0"))
            Case "1" : NotifyIcon1.Icon = My.Resources.serviceexclamation
            Case "2" : NotifyIcon1.Icon = My.Resources.errorimg
        End Select
    End Sub

    ''' <summary>
    ''' The double-click on the tray icon shares this handler. Setting Normal restores a minimized
    ''' window, and Activate brings it to the front.
    ''' </summary>
    Private Sub MenuItem_show_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_show.Click, NotifyIcon1.DoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub

    Private Sub ToolStripButtonTray_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonTray.Click
        ' Hides only when SpeichernAbfrage returns True, so cancelling its prompt keeps the window
        ' open.
        If SpeichernAbfrage() Then Me.Hide()
    End Sub

    Private Sub MenuItem_end_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_end.Click, ToolStripButtonEnd.Click
        ' Order matters: pending changes are settled first, then the user confirms (No is the
        ' default), and only then is STOPSOFORT set so that FormClosing lets the close through.
        If Not SpeichernAbfrage() Then Exit Sub
        If MyMessagebox.Show(GetResstring("endAbfrage", MNAME), PNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        STOPSOFORT = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The toolbar button and the settings button of each server tab all save the complete settings
    ''' in one SichernDBopt call.
    ''' </summary>
    Private Sub ToolStripButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonSave.Click, ButtonDBSettings.Click, ButtonDBSettings_1.Click, ButtonDBSettings_2.Click, ButtonDBSettings_3.Click
        SichernDBopt()
    End Sub

    Private Sub ToolStripMenuItem_Deutsch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Deutsch.Click, ToolStripMenuItem_English.Click
        ' The sender picks the language: the Deutsch item gives Deutsch and the English item gives
        ' English. The captions change at once, while saving waits for the change flag.
        Lang = IIf(sender Is ToolStripMenuItem_Deutsch, Language.Deutsch, Language.English)
        ÄnderungLang = True
        Sprache()
    End Sub

    ''' <summary>
    ''' The licence key dialog; the check stays in force, a new key takes effect through READCONN.
    ''' </summary>
    Private Sub ToolStripButtonKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonKey.Click
        ' The dialog is created fresh each time and disposed afterwards, because a form shown with
        ' ShowDialog is not disposed when it closes.
        Dim F As New DialogKey
        If F.ShowDialog(Me) = DialogResult.OK Then
            ' Only an OK result reloads the connection data and redraws the settings; Cancel
            ' leaves everything as it was.
            READCONN()
            Darstellen()
        End If
        F.Dispose()
    End Sub

    Private Sub HilfeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HilfeToolStripMenuItem.Click, IndexToolStripMenuItem.Click, SuchenToolStripMenuItem.Click, MenuItem_Help.Click
        Try
            ' The Index item opens the help index and the Suchen item opens the search; every
            ' other sender opens the table of contents. Errors are swallowed, so a missing help
            ' file shows nothing.
            Help.ShowHelp(Me, Helpfile, IIf(sender Is IndexToolStripMenuItem, HelpNavigator.Index, IIf(sender Is SuchenToolStripMenuItem, HelpNavigator.Find, HelpNavigator.TableOfContents)))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click, MenuItem_Info.Click
        ' Modal and disposed after closing, like the other dialogs of this window.
        Dim F As New FormImpressum
        F.ShowDialog(Me)
        F.Dispose()
    End Sub

    Private Sub MenuItem_SaveDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_SaveDB.Click, MenuItem_SaveDB1.Click
        ' The backup runs only after SpeichernAbfrage agrees, so unsaved settings are dealt with
        ' first; maintenance below starts without that question.
        If SpeichernAbfrage() Then M_Backup.Backup(Me)
    End Sub

    Private Sub MenuItem_Wartung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_Wartung.Click, MenuItem_Wartung1.Click
        M_Backup.Wartung(Me)
    End Sub

    Private Sub MenuItem_RestoreDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_RestoreDB.Click, MenuItem_RestoreDB1.Click
        ' Restore dialog, shown modally and disposed when it closes.
        Dim F As New Form2
        F.ShowDialog(Me)
        F.Dispose()
    End Sub

    Private Sub MenuItem_RestoreDBOther_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_RestoreDBOther.Click, MenuItem_RestoreDBOther1.Click
        ' The second restore dialog follows the same create, show and dispose pattern.
        Dim F As New Form3
        F.ShowDialog(Me)
        F.Dispose()
    End Sub

    ''' <summary>
    ''' Tests the connection with the server, login and authentication of that tab as entered.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click, Button1_1.Click, Button1_2.Click, Button1_3.Click
        ' Example: a click on Button1_2 gives i = 2, which selects ComboBoxInstance_2,
        ' CheckBox1_2, TextBox1_2 and TextBox2_2 from the parallel arrays.
        Dim i As Integer = Array.IndexOf(New Object() {Button1, Button1_1, Button1_2, Button1_3}, sender)
        Dim SN() As KryptonComboBox = {ComboBoxInstance, ComboBoxInstance_1, ComboBoxInstance_2, ComboBoxInstance_3}
        Dim WA() As KryptonCheckBox = {CheckBox1, CheckBox1_1, CheckBox1_2, CheckBox1_3}
        Dim U() As KryptonTextBox = {TextBox1, TextBox1_1, TextBox1_2, TextBox1_3}
        Dim P() As KryptonTextBox = {TextBox2, TextBox2_1, TextBox2_2, TextBox2_3}
        ' The test uses the values currently entered on the tab, not the saved ones, so settings
        ' can be tried before saving.
        Dim C As DB_CONN_STRUCTURE
        C.ServerName = SN(i).Text
        C.ISec = WA(i).Checked
        C.UID = U(i).Text
        C.PW = P(i).Text
        ' CONN_TEST runs on the UI thread; the wait cursor marks the time the window is blocked.
        Cursor = Cursors.WaitCursor
        Dim OK As Boolean = CONN_TEST(C)
        Cursor = Cursors.Default
        If OK Then
            MyMessagebox.Show(GetResstring("Test_conn_true", C.ServerName.Trim), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Else
            MyMessagebox.Show(GetResstring("Test_conn_false", C.ServerName.Trim), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' The own IP that a remote server of that tab reaches this computer at.
    ''' </summary>
    Private Sub BIP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BIP.Click, BIP_1.Click, BIP_2.Click, BIP_3.Click
        ' The same sender-index pattern as the connection test; FormIP gets the index through
        ' Rserver and the current address as its starting value.
        Dim L() As KryptonLabel = {L_IP, L_IP_1, L_IP_2, L_IP_3}
        Dim F As New FormIP
        F.Rserver = Array.IndexOf(New Object() {BIP, BIP_1, BIP_2, BIP_3}, sender)
        F.ThisIP = L(F.Rserver).Text.Trim
        ' The label changes only on OK and then takes the text chosen in the dialog's combo box.
        If F.ShowDialog(Me) = DialogResult.OK Then L(F.Rserver).Text = F.KryptonComboBox1.Text.Trim
        F.Dispose()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click, ButtonTemp.Click
        ' Button3 edits TextBoxDir and ButtonTemp edits TextBoxTemp; the current text is offered
        ' as the starting folder.
        Dim T As KryptonTextBox = IIf(sender Is Button3, TextBoxDir, TextBoxTemp)
        Dim s As String = GetFolderName(T.Text.Trim)
        ' An empty result, as when the dialog is cancelled, leaves the text unchanged.
        If s <> "" Then T.Text = s
    End Sub

    ''' <summary>
    ''' The program to run before (Button7) or after (Button8) a backup.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click, Button8.Click
        ' Button7 fills TextBoxTaskvor and Button8 fills TextBoxTasknach.
        Dim T As KryptonTextBox = IIf(sender Is Button7, TextBoxTaskvor, TextBoxTasknach)
        OpenFileDialog1.Title = GetResstring("OPENFILE_Title")
        OpenFileDialog1.Filter = GetResstring("OPENFILE_filter")
        ' Pre-filling the current path opens the dialog at the program already chosen.
        OpenFileDialog1.FileName = T.Text.Trim
        If OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then T.Text = OpenFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' Extra paths to back up; SichernDBopt saves them from DB_CONN.ZPATHS.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim F As New FormPATHS
        ' The dialog edits its own copy; DB_CONN.ZPATHS is replaced only on OK.
        F.ZPATHSTMP = DB_CONN.ZPATHS
        If F.ShowDialog(Me) = DialogResult.OK Then
            DB_CONN.ZPATHS = F.ZPATHSTMP
            LBPATHS.Items.Clear()
            ' A Nothing path list leaves the list box empty instead of failing in AddRange.
            If DB_CONN.ZPATHS IsNot Nothing Then LBPATHS.Items.AddRange(DB_CONN.ZPATHS)
            ' Marks the settings as changed, because the new paths reach the stored settings only
            ' through SichernDBopt.
            SubÄnderung(True)
        End If
        F.Dispose()
    End Sub

    ''' <summary>
    ''' SSL wants another SMTP port than plain mail: offers to change it.
    ''' </summary>
    Private Sub CheckBox_ssl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_ssl.Click
        ' The Click event sees the new Checked state, so checking SSL proposes 587 and unchecking
        ' proposes 25. Example: SSL checked with port 25 asks to switch to 587. The user is asked
        ' only when the port differs, and also when a custom port is set.
        Dim Port As Integer = IIf(CheckBox_ssl.Checked, 587, 25)
        If UD_smtp_port.Value <> Port AndAlso MyMessagebox.Show(GetResstring("Change_smtpport", Port.ToString), PNAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then UD_smtp_port.Value = Port
    End Sub

    ''' <summary>
    ''' Sends a test mail with the SMTP settings as entered.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' IsValidMAIL runs first; with invalid input nothing is sent.
        If IsValidMAIL(False) = False Then Exit Sub
        Try
            Cursor = Cursors.WaitCursor
            Dim Sendsmtp As New SmtpClient(TB_smtp_server.Text.Trim, Convert.ToInt32(UD_smtp_port.Value))
            ' Timeout is in milliseconds: Send waits at most 60 seconds.
            Sendsmtp.Timeout = 60000
            Sendsmtp.EnableSsl = CheckBox_ssl.Checked
            ' Credentials are set only when a user name is entered; otherwise the mail is sent
            ' without login.
            If TB_smtp_user.Text.Trim <> "" Then Sendsmtp.Credentials = New System.Net.NetworkCredential(TB_smtp_user.Text.Trim, TB_smtp_pw.Text.Trim)
            Dim Sendmail As New MailMessage
            Sendmail.From = New MailAddress(TB_smtp_absender.Text.Trim)
            ' Up to two recipients, and empty boxes are skipped. With neither filled in, Send
            ' throws, and the catch shows that message.
            If TB_smtp_empfaenger1.Text.Trim <> "" Then Sendmail.To.Add(New MailAddress(TB_smtp_empfaenger1.Text.Trim))
            If TB_smtp_empfaenger2.Text.Trim <> "" Then Sendmail.To.Add(New MailAddress(TB_smtp_empfaenger2.Text.Trim))
            Sendmail.Subject = GetResstring("isMail_subject_Mail", PNAME, SystemInformation.ComputerName.Trim)
            Sendmail.BodyEncoding = System.Text.Encoding.UTF8
            Sendmail.Body = GetResstring("Mail_test_erfolg_body", PNAME, SystemInformation.ComputerName.Trim)
            Sendsmtp.Send(Sendmail)
            Cursor = Cursors.Default
            ' On success the test mail's own body doubles as the confirmation text.
            MyMessagebox.Show(Sendmail.Body, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' Every failure is caught here (bad address, network, login), and the cursor is reset
            ' on both paths.
            Cursor = Cursors.Default
            MyMessagebox.Show(ex.Message, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Logs in to the FTP, FTPS or SFTP server as entered (the server text carries the port) and
    ''' lists the folder LabelFTP names.
    ''' </summary>
    Private Sub B_FTPTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_FTPTest.Click
        ' An empty folder means the root, "/".
        If LabelFTP.Text.Trim = "" Then LabelFTP.Text = "/"
        Cursor = Cursors.WaitCursor
        LVFTP.Items.Clear()
        ' The ".." entry always comes first with image 0. LVFTP_DoubleClick reads the image index:
        ' 0 for the parent, 1 for a folder, -1 for a file.
        LVFTP.Items.Add("..", 0)
        Try
            If RBFTP3.Checked Then
                ' The third option is SFTP; the other two share ftpclient, and RBFTP2 is passed as
                ' its flag.
                Dim CS As New SFTP_Class(TB_FTPServer.Text.Trim, TB_FTPName.Text.Trim, TB_FTPPW.Text.Trim)
                CS.Connect()
                For Each Item As String In CS.GetFileList(LabelFTP.Text.Trim)
                    ' Each entry is "name::type", and type "d" marks a folder. The server's own
                    ' "." and ".." are dropped because ".." is already listed.
                    Dim N() As String = Item.Split(New String() {"::"}, StringSplitOptions.None)
                    If N(0) <> "." And N(0) <> ".." Then LVFTP.Items.Add(N(0), IIf(N(1) = "d", 1, -1))
                Next
                CS.Close()
            Else
                Dim F As New ftpclient(TB_FTPServer.Text.Trim, TB_FTPName.Text.Trim, TB_FTPPW.Text.Trim, RBFTP2.Checked)
                Dim L() As ftpclient.FTPDetaill = F.directoryListDetail(LabelFTP.Text.Trim)
                ' ftpclient keeps its errors: an empty answer counts as failed.
                If L Is Nothing Then Throw New Exception
                For Each D As ftpclient.FTPDetaill In L
                    ' Files show NameOnly and folders their full Name; only folders get image 1
                    ' and can be opened.
                    LVFTP.Items.Add(IIf(D.File, D.NameOnly, D.Name), IIf(D.File, -1, 1))
                Next
            End If
        Catch ex As Exception
            ' Every failure gives the same warning. The list keeps ".." and any entries added
            ' before the error.
            MyMessagebox.Show(GetResstring("Test_ftp_false", TB_FTPServer.Text.Trim), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
        ' Reset outside the Try, so the cursor returns to normal after success and after failure.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the double-clicked folder (or ".." its parent) as the FTP folder and lists it.
    ''' </summary>
    Private Sub LVFTP_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVFTP.DoubleClick
        If LVFTP.SelectedItems.Count = 0 Then Exit Sub
        ' Example: LabelFTP "/data/backup/" gives Dir "/data/backup". ".." then yields "/data/",
        ' and folder "x" yields "/data/backup/x/". At the root, "/" gives Dir "" and ".." gives
        ' "", which B_FTPTest turns back into "/".
        Dim Dir As String = LabelFTP.Text.Trim.TrimEnd("/"c)
        Select Case LVFTP.SelectedItems(0).ImageIndex
            Case 0 : LabelFTP.Text = Dir.Substring(0, Dir.LastIndexOf("/"c) + 1)
            Case 1 : LabelFTP.Text = Dir & "/" & LVFTP.SelectedItems(0).Text & "/"
            ' Files (image -1) are not opened.
            Case Else : Exit Sub
        End Select
        ' Clicking the list button in code reuses the listing handler to show the new folder.
        B_FTPTest.PerformClick()
    End Sub

    ''' <summary>
    ''' The write test of the scheduled runs (IS_FTP_WRITE_Dienst) with the settings as entered:
    ''' uploads TESTFTP.txt into the FTP folder and deletes it again.
    ''' </summary>
    Private Sub B_FTPTestWrite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_FTPTestWrite.Click
        Dim C As DB_CONN_STRUCTURE
        C.FTP_SERVER = TB_FTPServer.Text.Trim
        C.FTP_USER = TB_FTPName.Text.Trim
        C.FTP_PW = TB_FTPPW.Text.Trim
        C.FTP_DIR = LabelFTP.Text.Trim
        ' Mode 2 is SFTP, 1 is the RBFTP2 option, and 0 otherwise; the entered values are used,
        ' not the saved ones.
        C.FTP_MODE = IIf(RBFTP3.Checked, 2, IIf(RBFTP2.Checked, 1, 0))
        Cursor = Cursors.WaitCursor
        ' This is the same check the scheduled runs use, so a pass here means that path can write
        ' with these settings; it blocks the UI until it finishes.
        Dim OK As Boolean = IS_FTP_WRITE_Dienst(C)
        Cursor = Cursors.Default
        If OK Then
            MyMessagebox.Show(GetResstring("Test_ftp_write_true", C.FTP_SERVER), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Else
            MyMessagebox.Show(GetResstring("Test_ftp_write_false", C.FTP_SERVER), PNAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub

End Class
