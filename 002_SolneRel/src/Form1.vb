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
Imports DBSave_SQLite
Imports Tamir
Imports Tamir.SharpSsh
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits KryptonForm

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is declared WithEvents, so Handles clauses bind to the field rather than
    ''' to the object. Assigning a new control to a field moves those handlers to the new object.
    ''' Renaming a field breaks every Handles clause and designer statement that names it.
    ''' </summary>
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    ''' <summary>
    ''' A NotifyIcon still visible when the process exits stays in the notification area until the
    ''' pointer passes over it. Hiding or disposing it on exit removes it at once.
    ''' </summary>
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
    ''' <summary>
    ''' These toolbar items are separate objects from the tray menu items whose names lack the
    ''' trailing 1. Setting Text or Enabled on one leaves the other unchanged.
    ''' </summary>
    Friend WithEvents MenuItem_SaveDB1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_RestoreDB1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem_RestoreDBOther1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem_Wartung1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Despite its name this is a ToolStripMenuItem, not a ToolStripButton, so a cast or type check
    ''' against ToolStripButton fails for it.
    ''' </summary>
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
    ''' <summary>
    ''' SelectedPath, and FileName on the file dialog, carry a new choice only when ShowDialog
    ''' returns DialogResult.OK. On Cancel they keep their previous value.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' ImageList images are looked up by index or key. Inserting or removing an image shifts every
    ''' later index and changes what index-based controls show.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so ticks never overlap. A long-running
    ''' Tick handler freezes the form for as long as it runs.
    ''' </summary>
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
    ''' <summary>
    ''' Controls with the suffixes _1, _2 and _3 repeat the unsuffixed set, giving four parallel
    ''' sets. A control added to one set without its counterparts leaves the sets out of step.
    ''' </summary>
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
    ''' <summary>
    ''' One button per set, following the same _1 to _3 suffix scheme.
    ''' </summary>
    Friend WithEvents ButtonVDICREATE As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonVDICREATE_1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonVDICREATE_2 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonVDICREATE_3 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    ''' <summary>
    ''' Like the other numeric controls, this holds a Decimal bounded by Minimum and Maximum, and it
    ''' repeats once per set.
    ''' </summary>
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
    ''' <summary>
    ''' BIP, L_IP and CBRemote follow the same four-way suffix scheme as the other per-set controls.
    ''' </summary>
    Friend WithEvents BIP As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents L_IP As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents L_IP_1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents BIP_1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents L_IP_2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents BIP_2 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents L_IP_3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents BIP_3 As ComponentFactory.Krypton.Toolkit.KryptonButton
    ''' <summary>
    ''' This list belongs to the unsuffixed set even though it is declared apart from the others.
    ''' Field declaration order has no effect on layout or tab order. Check marks are stored per
    ''' item, so clearing or refilling Items drops all of them, and any marks to keep have to be
    ''' reapplied after a reload.
    ''' </summary>
    Friend WithEvents CheckedListBoxDB As ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox

    ''' <summary>
    ''' This field is Public, unlike the Friend controls and the Private fields below, so code in
    ''' any assembly holding this form can read and set it. It starts False.
    ''' </summary>
    Public SMSG As Boolean

#Region "Globale Variablen"

    ''' <summary>
    ''' Class-level Dim fields are Private, and these Booleans start False.
    ''' </summary>
    Dim Änderung As Boolean
    Dim ÄnderungLang As Boolean
    ''' <summary>
    ''' ÄnderungDB and its _1 to _3 variants follow the same four-way suffix scheme as the controls.
    ''' </summary>
    Dim ÄnderungDB As Boolean
    Dim ÄnderungDB_1 As Boolean
    Dim ÄnderungDB_2 As Boolean
    Dim ÄnderungDB_3 As Boolean

    Dim STOPSOFORT As Boolean
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Dim SCHEDULAPIVERSION As Integer

    ''' <summary>
    ''' A WebBrowser wraps an ActiveX control and has to be created and used on a single-threaded
    ''' apartment thread such as the UI thread. The field is Nothing until assigned.
    ''' </summary>
    Dim WB As System.Windows.Forms.WebBrowser


    ''' <summary>
    ''' Starts as Nothing. The VB = operator treats Nothing as equal to an empty string, but calling
    ''' a String member such as Length before assignment throws NullReferenceException.
    ''' </summary>
    Dim DBname As String

#End Region

End Class
