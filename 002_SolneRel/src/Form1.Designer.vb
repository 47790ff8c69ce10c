Partial Class Form1
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuItem_show = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem_SaveDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_RestoreDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_RestoreDBOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem_Wartung = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_Info = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem_end = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.MenuItem_SaveDB1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_RestoreDB1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_RestoreDBOther1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem_Wartung1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonTray = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonKey = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDDB_lang = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem_Deutsch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_English = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuchenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.AufUpdateÜberprüfenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ContextMenuStrip4 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.UD_FTPRESPONSETIMEOUT = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TAB = New SolneRel.CustomTabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckedListBoxDB = New ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox()
        Me.CheckBoxSysDB = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.CheckBoxAllDB = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.L_IP = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.BIP = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.CBRemote = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.NUD_PORT = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ButtonVDICREATE = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.CheckBox1 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.NUD_TOUT = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ComboBoxInstance = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.ButtonDBSettings = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Button1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBox1 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TextBox2 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.PanelServer2 = New System.Windows.Forms.Panel()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.L_IP_1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.BIP_1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.CBRemote_1 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.NUD_PORT_1 = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ButtonVDICREATE_1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.NUD_TOUT_1 = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ComboBoxInstance_1 = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.ButtonDBSettings_1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Button1_1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label35 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBox1_1 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TextBox2_1 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label36 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label37 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label38 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.CheckBox1_1 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxAllDB_1 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label34 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.CheckedListBoxDB_1 = New ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox()
        Me.CheckBoxSysDB_1 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.PanelServer3 = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.L_IP_2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.BIP_2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.CBRemote_2 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.NUD_PORT_2 = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ButtonVDICREATE_2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.NUD_TOUT_2 = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ComboBoxInstance_2 = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.ButtonDBSettings_2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Button1_2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label10 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBox1_2 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TextBox2_2 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label11 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label15 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label16 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.CheckBox1_2 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxAllDB_2 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label22 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.CheckedListBoxDB_2 = New ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox()
        Me.CheckBoxSysDB_2 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.PanelServer4 = New System.Windows.Forms.Panel()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.L_IP_3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.BIP_3 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.CBRemote_3 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.NUD_PORT_3 = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ButtonVDICREATE_3 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.NUD_TOUT_3 = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.ComboBoxInstance_3 = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.ButtonDBSettings_3 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Button1_3 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label23 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBox1_3 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TextBox2_3 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label24 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label26 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label27 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.CheckBox1_3 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxAllDB_3 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label28 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.CheckedListBoxDB_3 = New ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox()
        Me.CheckBoxSysDB_3 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ButtonTemp = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.TextBoxTemp = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBoxDir = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.LabelFTP = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.UD_FTPPORT = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.B_FTPTestWrite = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.B_FTPTest = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label40 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.RBFTP3 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RBFTP2 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RBFTP1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.Label14 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label13 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TB_FTPServer = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label12 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TB_FTPPW = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TB_FTPName = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LVFTP = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxZIP = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.CheckBoxAES = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.RadioButton3 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RadioButton2 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.CheckBoxOwnDir = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.RadioButton1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PanelPlanung = New System.Windows.Forms.Panel()
        Me.GroupBox_Wartung = New System.Windows.Forms.GroupBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.GV_Wartung = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button_Wartung_Delete = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Button_Wartung_Edit = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.nud_IndexProz_max = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.nud_IndexProz_min = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Label49 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label50 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label51 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label52 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.PictureBox_Wartung = New System.Windows.Forms.PictureBox()
        Me.GroupBox_Diff = New System.Windows.Forms.GroupBox()
        Me.GV_Diff = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button_Diff_Delete = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Button_Diff_Edit = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.PictureBox_Diff = New System.Windows.Forms.PictureBox()
        Me.Label54 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.GroupBox_Gesamt = New System.Windows.Forms.GroupBox()
        Me.GV_Gesamt = New ComponentFactory.Krypton.Toolkit.KryptonDataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button_Gesamt_Delete = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Button_Gesamt_Edit = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.NumericUpDown_Aufbewahrung = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Label56 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label57 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.PictureBox_Gesamt = New System.Windows.Forms.PictureBox()
        Me.Label55 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.LBPATHS = New ComponentFactory.Krypton.Toolkit.KryptonListBox()
        Me.Button6 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Label7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Button8 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.NumericUpDownTasknach = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Label45 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBoxTasknach = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label46 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBoxTasknachArg = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label48 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.NumericUpDownTaskvor = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.Label47 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label44 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBoxTaskvorArg = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label43 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TextBoxTaskvor = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.UD_smtp_port = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
        Me.CheckBox_ssl = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.TB_smtp_pw = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label41 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label42 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TB_smtp_user = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TB_smtp_empfaenger2 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TB_smtp_empfaenger1 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label21 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label20 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label19 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TB_smtp_absender = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label18 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TB_smtp_server = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label17 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.RB_EM1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RB_EM2 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RB_EM0 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.RB_EE2 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RB_EE1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RB_EE0 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.ContextMenuStrip4.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.TAB.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ComboBoxInstance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.PanelServer2.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.ComboBoxInstance_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.PanelServer3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.ComboBoxInstance_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox15.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.PanelServer4.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        CType(Me.ComboBoxInstance_3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox17.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.PanelPlanung.SuspendLayout()
        Me.GroupBox_Wartung.SuspendLayout()
        CType(Me.GV_Wartung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Wartung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Diff.SuspendLayout()
        CType(Me.GV_Diff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Diff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Gesamt.SuspendLayout()
        CType(Me.GV_Gesamt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Gesamt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.AutoSize = True
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(859, 666)
        Me.KryptonPanel.TabIndex = 0
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "ende16.gif")
        Me.ImageList2.Images.SetKeyName(1, "CLSDFOLD.ICO")
        Me.ImageList2.Images.SetKeyName(2, "neu16.gif")
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Text = "Shark EDV Invent"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem_show, Me.ToolStripSeparator6, Me.MenuItem_SaveDB, Me.MenuItem_RestoreDB, Me.MenuItem_RestoreDBOther, Me.ToolStripSeparator7, Me.MenuItem_Wartung, Me.ToolStripSeparator8, Me.ToolStripMenuItem11, Me.ToolStripSeparator9, Me.ToolStripSeparator19, Me.MenuItem_Help, Me.MenuItem_Info, Me.ToolStripSeparator13, Me.MenuItem_end})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(337, 238)
        '
        'MenuItem_show
        '
        Me.MenuItem_show.Name = "MenuItem_show"
        Me.MenuItem_show.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_show.Tag = "\__%MNAME% anzeigen...__Show %MNAME%"
        Me.MenuItem_show.Text = "Monitor anzeigen..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(333, 6)
        '
        'MenuItem_SaveDB
        '
        Me.MenuItem_SaveDB.Image = My.Resources.Resources.db_backup
        Me.MenuItem_SaveDB.Name = "MenuItem_SaveDB"
        Me.MenuItem_SaveDB.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_SaveDB.Tag = "\__Datenbanken jetzt sichern__&Backup databases now"
        Me.MenuItem_SaveDB.Text = "Datenbanken jetzt sichern"
        '
        'MenuItem_RestoreDB
        '
        Me.MenuItem_RestoreDB.Image = My.Resources.Resources.db_restore_16
        Me.MenuItem_RestoreDB.Name = "MenuItem_RestoreDB"
        Me.MenuItem_RestoreDB.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_RestoreDB.Tag = "\__Datenbank wiederherstellen...__&Restore database now..."
        Me.MenuItem_RestoreDB.Text = "Datenbank wiederherstellen..."
        '
        'MenuItem_RestoreDBOther
        '
        Me.MenuItem_RestoreDBOther.Name = "MenuItem_RestoreDBOther"
        Me.MenuItem_RestoreDBOther.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_RestoreDBOther.Tag = "\__Datenbank von anderem Server wiederherstellen ...__&Restore database from diff" & _
            "erent server..."
        Me.MenuItem_RestoreDBOther.Text = "Datenbank von anderem Server wiederherstellen ..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(333, 6)
        '
        'MenuItem_Wartung
        '
        Me.MenuItem_Wartung.Name = "MenuItem_Wartung"
        Me.MenuItem_Wartung.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_Wartung.Tag = "\__Datenbankwartung jetzt ausführen...__&Reindex database now..."
        Me.MenuItem_Wartung.Text = "Datenbankwartung jetzt ausführen"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(333, 6)
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(336, 22)
        Me.ToolStripMenuItem11.Text = "auf Update überprüfen..."
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(333, 6)
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(333, 6)
        '
        'MenuItem_Help
        '
        Me.MenuItem_Help.Image = My.Resources.Resources.help
        Me.MenuItem_Help.Name = "MenuItem_Help"
        Me.MenuItem_Help.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_Help.Tag = "\__Hilfe...__Help..."
        Me.MenuItem_Help.Text = "Hilfe zu DBSave..."
        '
        'MenuItem_Info
        '
        Me.MenuItem_Info.Image = My.Resources.Resources.INFO
        Me.MenuItem_Info.Name = "MenuItem_Info"
        Me.MenuItem_Info.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_Info.Tag = "\__Info über %PNAME%...__About %PNAME%..."
        Me.MenuItem_Info.Text = "Impressum ..."
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(333, 6)
        '
        'MenuItem_end
        '
        Me.MenuItem_end.Image = My.Resources.Resources.delete
        Me.MenuItem_end.Name = "MenuItem_end"
        Me.MenuItem_end.Size = New System.Drawing.Size(336, 22)
        Me.MenuItem_end.Tag = "\__%MNAME% Beenden__Exit %MNAME%"
        Me.MenuItem_end.Text = "Monitor  beenden"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.CanOverflow = False
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.ToolStripSeparator2, Me.ToolStripButtonSave, Me.ToolStripSeparator1, Me.ToolStripButtonTray, Me.ToolStripSeparator3, Me.ToolStripButtonKey, Me.ToolStripSeparator4, Me.ToolStripDDB_lang, Me.ToolStripSeparator5, Me.ToolStripDropDownButton2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(859, 25)
        Me.ToolStrip1.TabIndex = 57
        Me.ToolStrip1.Tag = ""
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem_SaveDB1, Me.MenuItem_RestoreDB1, Me.MenuItem_RestoreDBOther1, Me.ToolStripSeparator10, Me.MenuItem_Wartung1, Me.ToolStripSeparator11, Me.ToolStripSeparator12, Me.ToolStripButtonEnd})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripDropDownButton1.Tag = "\__&Datei__&File"
        Me.ToolStripDropDownButton1.Text = "&Datei"
        Me.ToolStripDropDownButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'MenuItem_SaveDB1
        '
        Me.MenuItem_SaveDB1.Image = My.Resources.Resources.db_backup
        Me.MenuItem_SaveDB1.Name = "MenuItem_SaveDB1"
        Me.MenuItem_SaveDB1.Size = New System.Drawing.Size(340, 22)
        Me.MenuItem_SaveDB1.Tag = "\__Datenbanken jetzt sichern__&Backup databases now"
        Me.MenuItem_SaveDB1.Text = "Datenbanken jetzt sichern"
        '
        'MenuItem_RestoreDB1
        '
        Me.MenuItem_RestoreDB1.Image = My.Resources.Resources.db_restore_16
        Me.MenuItem_RestoreDB1.Name = "MenuItem_RestoreDB1"
        Me.MenuItem_RestoreDB1.Size = New System.Drawing.Size(340, 22)
        Me.MenuItem_RestoreDB1.Tag = "\__Datenbank wiederherstellen...__&Restore database ..."
        Me.MenuItem_RestoreDB1.Text = "Datenbank wiederherstellen..."
        '
        'MenuItem_RestoreDBOther1
        '
        Me.MenuItem_RestoreDBOther1.Name = "MenuItem_RestoreDBOther1"
        Me.MenuItem_RestoreDBOther1.Size = New System.Drawing.Size(340, 22)
        Me.MenuItem_RestoreDBOther1.Tag = "\__Datenbank von anderem Server wiederherstellen ...__&Restore database from diff" & _
            "erent server..."
        Me.MenuItem_RestoreDBOther1.Text = "Datenbank von anderem Server wiederherstellen ..."
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(337, 6)
        '
        'MenuItem_Wartung1
        '
        Me.MenuItem_Wartung1.Name = "MenuItem_Wartung1"
        Me.MenuItem_Wartung1.Size = New System.Drawing.Size(340, 22)
        Me.MenuItem_Wartung1.Tag = "\__Datenbankwartung jetzt ausführen...__&Reindex database now..."
        Me.MenuItem_Wartung1.Text = "Datenbankwartung jetzt ausführen"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(337, 6)
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(337, 6)
        '
        'ToolStripButtonEnd
        '
        Me.ToolStripButtonEnd.Image = My.Resources.Resources.delete
        Me.ToolStripButtonEnd.Name = "ToolStripButtonEnd"
        Me.ToolStripButtonEnd.Size = New System.Drawing.Size(340, 22)
        Me.ToolStripButtonEnd.Tag = "\__%MNAME% Be&enden__&Exit %MNAME%"
        Me.ToolStripButtonEnd.Text = "Be&enden"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSave
        '
        Me.ToolStripButtonSave.Image = My.Resources.Resources.save16
        Me.ToolStripButtonSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSave.Name = "ToolStripButtonSave"
        Me.ToolStripButtonSave.Size = New System.Drawing.Size(79, 22)
        Me.ToolStripButtonSave.Tag = "\__Speichern__Save"
        Me.ToolStripButtonSave.Text = "Speichern"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonTray
        '
        Me.ToolStripButtonTray.Image = My.Resources.Resources.RedoToolStripMenuItem_Image
        Me.ToolStripButtonTray.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonTray.Name = "ToolStripButtonTray"
        Me.ToolStripButtonTray.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripButtonTray.Tag = "\__im Systemtray ablegen__Move to systemtray"
        Me.ToolStripButtonTray.Text = "im Systemtray ablegen"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonKey
        '
        Me.ToolStripButtonKey.Image = My.Resources.Resources.PrimaryKey
        Me.ToolStripButtonKey.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonKey.Name = "ToolStripButtonKey"
        Me.ToolStripButtonKey.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripButtonKey.Tag = "\__Freischaltcode...__Licencekey..."
        Me.ToolStripButtonKey.Text = "Freischaltcode..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDDB_lang
        '
        Me.ToolStripDDB_lang.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_Deutsch, Me.ToolStripMenuItem_English})
        Me.ToolStripDDB_lang.Image = My.Resources.Resources.uk_flag_16
        Me.ToolStripDDB_lang.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDDB_lang.Name = "ToolStripDDB_lang"
        Me.ToolStripDDB_lang.Size = New System.Drawing.Size(137, 22)
        Me.ToolStripDDB_lang.Tag = "\__Select Language__Sprache auswählen"
        Me.ToolStripDDB_lang.Text = "Sprache auswählen"
        Me.ToolStripDDB_lang.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolStripMenuItem_Deutsch
        '
        Me.ToolStripMenuItem_Deutsch.BackgroundImage = My.Resources.Resources.german_flag
        Me.ToolStripMenuItem_Deutsch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ToolStripMenuItem_Deutsch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripMenuItem_Deutsch.Name = "ToolStripMenuItem_Deutsch"
        Me.ToolStripMenuItem_Deutsch.Size = New System.Drawing.Size(117, 22)
        Me.ToolStripMenuItem_Deutsch.Text = "Deutsch"
        Me.ToolStripMenuItem_Deutsch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripMenuItem_English
        '
        Me.ToolStripMenuItem_English.BackgroundImage = My.Resources.Resources.uk_flag
        Me.ToolStripMenuItem_English.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ToolStripMenuItem_English.Name = "ToolStripMenuItem_English"
        Me.ToolStripMenuItem_English.Size = New System.Drawing.Size(117, 22)
        Me.ToolStripMenuItem_English.Text = "English"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HilfeToolStripMenuItem, Me.IndexToolStripMenuItem, Me.SuchenToolStripMenuItem, Me.ToolStripSeparator18, Me.AufUpdateÜberprüfenToolStripMenuItem, Me.ToolStripSeparator14, Me.ToolStripMenuItem1})
        Me.ToolStripDropDownButton2.Image = My.Resources.Resources.help
        Me.ToolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(61, 22)
        Me.ToolStripDropDownButton2.Tag = "\__Hilfe...__Help..."
        Me.ToolStripDropDownButton2.Text = "&Hilfe"
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.HilfeToolStripMenuItem.Tag = "\__&Inhalt__&Content"
        Me.HilfeToolStripMenuItem.Text = "&Inhalt"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.IndexToolStripMenuItem.Tag = ""
        Me.IndexToolStripMenuItem.Text = "&Index"
        Me.IndexToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SuchenToolStripMenuItem
        '
        Me.SuchenToolStripMenuItem.Name = "SuchenToolStripMenuItem"
        Me.SuchenToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.SuchenToolStripMenuItem.Tag = "\__Suchen__Search"
        Me.SuchenToolStripMenuItem.Text = "Suchen"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(200, 6)
        '
        'AufUpdateÜberprüfenToolStripMenuItem
        '
        Me.AufUpdateÜberprüfenToolStripMenuItem.Name = "AufUpdateÜberprüfenToolStripMenuItem"
        Me.AufUpdateÜberprüfenToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.AufUpdateÜberprüfenToolStripMenuItem.Tag = "\__auf Update überprüfen...__Check for update..."
        Me.AufUpdateÜberprüfenToolStripMenuItem.Text = "auf Update überprüfen..."
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(200, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Image = My.Resources.Resources.INFO
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(203, 22)
        Me.ToolStripMenuItem1.Tag = "\__Info über %PNAME%...__About %PNAME%..."
        Me.ToolStripMenuItem1.Text = "Info über DBSave ..."
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.Transparent
        Me.StatusStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripProgressBar2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 644)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(859, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 60
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(844, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "Bereit"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(121, 17)
        Me.ToolStripStatusLabel2.Text = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Visible = False
        '
        'ToolStripProgressBar2
        '
        Me.ToolStripProgressBar2.ForeColor = System.Drawing.Color.Green
        Me.ToolStripProgressBar2.Name = "ToolStripProgressBar2"
        Me.ToolStripProgressBar2.Size = New System.Drawing.Size(250, 16)
        Me.ToolStripProgressBar2.Visible = False
        '
        'StatusStrip2
        '
        Me.StatusStrip2.BackColor = System.Drawing.Color.Transparent
        Me.StatusStrip2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel3, Me.ToolStripProgressBar1})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 622)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip2.Size = New System.Drawing.Size(859, 22)
        Me.StatusStrip2.SizingGrip = False
        Me.StatusStrip2.TabIndex = 61
        Me.StatusStrip2.Text = "StatusStrip2"
        Me.StatusStrip2.Visible = False
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.AutoSize = False
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(592, 17)
        Me.ToolStripStatusLabel3.Spring = True
        Me.ToolStripStatusLabel3.Tag = "\__Gesamt:__Complete:"
        Me.ToolStripStatusLabel3.Text = "Gesamt:"
        Me.ToolStripStatusLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabel3.Visible = False
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.AutoSize = False
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(250, 16)
        Me.ToolStripProgressBar1.Visible = False
        '
        'ContextMenuStrip4
        '
        Me.ContextMenuStrip4.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.ContextMenuStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripSeparator17, Me.ToolStripMenuItem10})
        Me.ContextMenuStrip4.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip4.Size = New System.Drawing.Size(189, 76)
        Me.ContextMenuStrip4.Tag = "z"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Image = My.Resources.Resources.new_24
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem8.Tag = "\__Task bearbeiten/neu__Task edit/new__new"
        Me.ToolStripMenuItem8.Text = "Task bearbeiten/neu"
        Me.ToolStripMenuItem8.Visible = False
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Image = My.Resources.Resources.Open_folder_16
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem9.Tag = "\__Task bearbeiten/neu__Task edit/new__edit"
        Me.ToolStripMenuItem9.Text = "Task bearbeiten/neu"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(185, 6)
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Image = My.Resources.Resources.deleteRed16
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem10.Tag = "\__Task komplett löschen__delete complete Task__delete"
        Me.ToolStripMenuItem10.Text = "Task komplett löschen"
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripSeparator16, Me.ToolStripMenuItem7})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(189, 76)
        Me.ContextMenuStrip3.Tag = "y"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Image = My.Resources.Resources.new_24
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem5.Tag = "\__Task bearbeiten/neu__Task edit/new__new"
        Me.ToolStripMenuItem5.Text = "Task bearbeiten/neu"
        Me.ToolStripMenuItem5.Visible = False
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Image = My.Resources.Resources.Open_folder_16
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem6.Tag = "\__Task bearbeiten/neu__Task edit/new__edit"
        Me.ToolStripMenuItem6.Text = "Task bearbeiten/neu"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(185, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Image = My.Resources.Resources.deleteRed16
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem7.Tag = "\__Task komplett löschen__delete complete Task__delete"
        Me.ToolStripMenuItem7.Text = "Task komplett löschen"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripMenuItem2, Me.ToolStripSeparator15, Me.ToolStripMenuItem4})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(189, 76)
        Me.ContextMenuStrip2.Tag = "x"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Image = My.Resources.Resources.new_24
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem3.Tag = "\__Task bearbeiten/neu__Task edit/new__new"
        Me.ToolStripMenuItem3.Text = "Task bearbeiten/neu"
        Me.ToolStripMenuItem3.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.Open_folder_16
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem2.Tag = "\__Task bearbeiten/neu__Task edit/new__edit"
        Me.ToolStripMenuItem2.Text = "Task bearbeiten/neu"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(185, 6)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Image = My.Resources.Resources.deleteRed16
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(188, 22)
        Me.ToolStripMenuItem4.Tag = "\__Task komplett löschen__delete complete Task__delete"
        Me.ToolStripMenuItem4.Text = "Task komplett löschen"
        '
        'UD_FTPRESPONSETIMEOUT
        '
        Me.UD_FTPRESPONSETIMEOUT.Location = New System.Drawing.Point(752, 82)
        Me.UD_FTPRESPONSETIMEOUT.Name = "UD_FTPRESPONSETIMEOUT"
        Me.UD_FTPRESPONSETIMEOUT.Size = New System.Drawing.Size(59, 22)
        Me.UD_FTPRESPONSETIMEOUT.TabIndex = 43
        Me.ToolTip1.SetToolTip(Me.UD_FTPRESPONSETIMEOUT, "FTP- Response Timeout in Minuten, je nach Anzahl u. Grösse der Datenbanken sollten" & _
                " Sie hier mind. 10 Minuten angeben.")
        Me.UD_FTPRESPONSETIMEOUT.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "Ziel Verzeichnis auswählen ..."
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 5000
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'TAB
        '
        Me.TAB.Controls.Add(Me.TabPage2)
        Me.TAB.Controls.Add(Me.TabPage7)
        Me.TAB.Controls.Add(Me.TabPage6)
        Me.TAB.Controls.Add(Me.TabPage8)
        Me.TAB.Controls.Add(Me.TabPage4)
        Me.TAB.Controls.Add(Me.TabPage3)
        Me.TAB.Controls.Add(Me.TabPage1)
        Me.TAB.Controls.Add(Me.TabPage5)
        Me.TAB.ItemSize = New System.Drawing.Size(0, 15)
        Me.TAB.Location = New System.Drawing.Point(5, 44)
        Me.TAB.Name = "TAB"
        Me.TAB.Padding = New System.Drawing.Point(9, 0)
        Me.TAB.SelectedIndex = 0
        Me.TAB.Size = New System.Drawing.Size(848, 578)
        Me.TAB.TabIndex = 2
        '
        Call InitializeComponentPart2()
        Call InitializeComponentPart3()
        Call InitializeComponentPart4()
        Call InitializeComponentPart5()

    End Sub

End Class
