Partial Public Class Form1
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
         
        '
        'Button_Wartung_Edit
        '
        Me.Button_Wartung_Edit.Tag = "\__Task bearbeiten/neu__Task edit/new"
        Me.Button_Wartung_Edit.Values.Image = My.Resources.Resources.Open_folder_16
        Me.Button_Wartung_Edit.Values.Text = "Task bearbeiten/neu"
        '
        'nud_IndexProz_max
        '
        Me.nud_IndexProz_max.DecimalPlaces = 1
        Me.nud_IndexProz_max.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nud_IndexProz_max.Location = New System.Drawing.Point(286, 52)
        Me.nud_IndexProz_max.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nud_IndexProz_max.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nud_IndexProz_max.Name = "nud_IndexProz_max"
        Me.nud_IndexProz_max.Size = New System.Drawing.Size(64, 22)
        Me.nud_IndexProz_max.TabIndex = 46
        Me.nud_IndexProz_max.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'nud_IndexProz_min
        '
        Me.nud_IndexProz_min.DecimalPlaces = 1
        Me.nud_IndexProz_min.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nud_IndexProz_min.Location = New System.Drawing.Point(286, 18)
        Me.nud_IndexProz_min.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nud_IndexProz_min.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nud_IndexProz_min.Name = "nud_IndexProz_min"
        Me.nud_IndexProz_min.Size = New System.Drawing.Size(64, 22)
        Me.nud_IndexProz_min.TabIndex = 45
        Me.nud_IndexProz_min.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label49
        '
        Me.Label49.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label49.Location = New System.Drawing.Point(373, 52)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(143, 20)
        Me.Label49.TabIndex = 32
        Me.Label49.Tag = "\__Prozent Fragmentierung__Percent fragmentation"
        Me.Label49.Values.Text = "Prozent Fragmentierung"
        '
        'Label50
        '
        Me.Label50.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label50.Location = New System.Drawing.Point(373, 20)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(143, 20)
        Me.Label50.TabIndex = 29
        Me.Label50.Tag = "\__Prozent Fragmentierung__Percent fragmentation"
        Me.Label50.Values.Text = "Prozent Fragmentierung"
        '
        'Label51
        '
        Me.Label51.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label51.Location = New System.Drawing.Point(65, 52)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(142, 20)
        Me.Label51.TabIndex = 30
        Me.Label51.Tag = "\__Indizies neu erstellen ab__Rebuild indexes if more than "
        Me.Label51.Values.Text = "Indizies neu erstellen ab"
        '
        'Label52
        '
        Me.Label52.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label52.Location = New System.Drawing.Point(65, 20)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(163, 20)
        Me.Label52.TabIndex = 28
        Me.Label52.Tag = "\__Indizies neu organisieren ab__Reorganize indexes if more than "
        Me.Label52.Values.Text = "Indizies neu organisieren ab"
        '
        'PictureBox_Wartung
        '
        Me.PictureBox_Wartung.Image = My.Resources.Resources.schedul_disabled
        Me.PictureBox_Wartung.Location = New System.Drawing.Point(11, 18)
        Me.PictureBox_Wartung.Name = "PictureBox_Wartung"
        Me.PictureBox_Wartung.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox_Wartung.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Wartung.TabIndex = 26
        Me.PictureBox_Wartung.TabStop = False
        '
        'GroupBox_Diff
        '
        Me.GroupBox_Diff.Controls.Add(Me.GV_Diff)
        Me.GroupBox_Diff.Controls.Add(Me.Button_Diff_Delete)
        Me.GroupBox_Diff.Controls.Add(Me.Button_Diff_Edit)
        Me.GroupBox_Diff.Controls.Add(Me.PictureBox_Diff)
        Me.GroupBox_Diff.Controls.Add(Me.Label54)
        Me.GroupBox_Diff.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox_Diff.Location = New System.Drawing.Point(4, 165)
        Me.GroupBox_Diff.Name = "GroupBox_Diff"
        Me.GroupBox_Diff.Size = New System.Drawing.Size(824, 151)
        Me.GroupBox_Diff.TabIndex = 17
        Me.GroupBox_Diff.TabStop = False
        Me.GroupBox_Diff.Tag = "\__Differenzielle Sicherung__Differential backup"
        Me.GroupBox_Diff.Text = "Differenzielle Sicherung"
        '
        'GV_Diff
        '
        Me.GV_Diff.AllowUserToAddRows = False
        Me.GV_Diff.AllowUserToDeleteRows = False
        Me.GV_Diff.AllowUserToResizeColumns = False
        Me.GV_Diff.AllowUserToResizeRows = False
        Me.GV_Diff.ColumnHeadersVisible = False
        Me.GV_Diff.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.GV_Diff.ContextMenuStrip = Me.ContextMenuStrip3
        Me.GV_Diff.GridStyles.Style = ComponentFactory.Krypton.Toolkit.DataGridViewStyle.Sheet
        Me.GV_Diff.GridStyles.StyleBackground = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridBackgroundSheet
        Me.GV_Diff.GridStyles.StyleColumn = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Diff.GridStyles.StyleDataCells = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Diff.GridStyles.StyleRow = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Diff.HideOuterBorders = True
        Me.GV_Diff.Location = New System.Drawing.Point(11, 72)
        Me.GV_Diff.MultiSelect = False
        Me.GV_Diff.Name = "GV_Diff"
        Me.GV_Diff.ReadOnly = True
        Me.GV_Diff.RowHeadersVisible = False
        Me.GV_Diff.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GV_Diff.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GV_Diff.ShowEditingIcon = False
        Me.GV_Diff.Size = New System.Drawing.Size(565, 73)
        Me.GV_Diff.StandardTab = True
        Me.GV_Diff.TabIndex = 49
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.Frozen = True
        Me.DataGridViewTextBoxColumn1.HeaderText = "Column1"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 24
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.Frozen = True
        Me.DataGridViewTextBoxColumn2.HeaderText = "Column2"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 600
        '
        'Button_Diff_Delete
        '
        Me.Button_Diff_Delete.Location = New System.Drawing.Point(582, 115)
        Me.Button_Diff_Delete.Name = "Button_Diff_Delete"
        Me.Button_Diff_Delete.Size = New System.Drawing.Size(232, 30)
        Me.Button_Diff_Delete.TabIndex = 48
        Me.Button_Diff_Delete.Tag = "\__Task komplett löschen__delete complete Task"
        Me.Button_Diff_Delete.Values.Image = My.Resources.Resources.deleteRed16
        Me.Button_Diff_Delete.Values.Text = "Task komplett löschen"
        '
        'Button_Diff_Edit
        '
        Me.Button_Diff_Edit.Location = New System.Drawing.Point(582, 72)
        Me.Button_Diff_Edit.Name = "Button_Diff_Edit"
        Me.Button_Diff_Edit.Size = New System.Drawing.Size(232, 30)
        Me.Button_Diff_Edit.TabIndex = 47
        Me.Button_Diff_Edit.Tag = "\__Task bearbeiten/neu__Task edit/new"
        Me.Button_Diff_Edit.Values.Image = My.Resources.Resources.Open_folder_16
        Me.Button_Diff_Edit.Values.Text = "Task bearbeiten/neu"
        '
        'PictureBox_Diff
        '
        Me.PictureBox_Diff.Image = My.Resources.Resources.schedul_disabled
        Me.PictureBox_Diff.Location = New System.Drawing.Point(11, 18)
        Me.PictureBox_Diff.Name = "PictureBox_Diff"
        Me.PictureBox_Diff.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox_Diff.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Diff.TabIndex = 1
        Me.PictureBox_Diff.TabStop = False
        '
        'Label54
        '
        Me.Label54.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label54.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label54.Location = New System.Drawing.Point(94, 40)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(96, 20)
        Me.Label54.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Label54.TabIndex = 27
        Me.Label54.Tag = "\__Planungszeiten:__schedule:"
        Me.Label54.Values.Text = "Planungszeiten:"
        '
        'GroupBox_Gesamt
        '
        Me.GroupBox_Gesamt.Controls.Add(Me.GV_Gesamt)
        Me.GroupBox_Gesamt.Controls.Add(Me.Button_Gesamt_Delete)
        Me.GroupBox_Gesamt.Controls.Add(Me.Button_Gesamt_Edit)
        Me.GroupBox_Gesamt.Controls.Add(Me.NumericUpDown_Aufbewahrung)
        Me.GroupBox_Gesamt.Controls.Add(Me.Label56)
        Me.GroupBox_Gesamt.Controls.Add(Me.Label57)
        Me.GroupBox_Gesamt.Controls.Add(Me.PictureBox_Gesamt)
        Me.GroupBox_Gesamt.Controls.Add(Me.Label55)
        Me.GroupBox_Gesamt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox_Gesamt.Location = New System.Drawing.Point(4, 7)
        Me.GroupBox_Gesamt.Name = "GroupBox_Gesamt"
        Me.GroupBox_Gesamt.Size = New System.Drawing.Size(824, 151)
        Me.GroupBox_Gesamt.TabIndex = 16
        Me.GroupBox_Gesamt.TabStop = False
        Me.GroupBox_Gesamt.Tag = "\__Vollständige Sicherung__Full backup"
        Me.GroupBox_Gesamt.Text = "Vollständige Sicherung"
        '
        'GV_Gesamt
        '
        Me.GV_Gesamt.AllowUserToAddRows = False
        Me.GV_Gesamt.AllowUserToDeleteRows = False
        Me.GV_Gesamt.AllowUserToResizeColumns = False
        Me.GV_Gesamt.AllowUserToResizeRows = False
        Me.GV_Gesamt.ColumnHeadersVisible = False
        Me.GV_Gesamt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.GV_Gesamt.ContextMenuStrip = Me.ContextMenuStrip2
        Me.GV_Gesamt.GridStyles.Style = ComponentFactory.Krypton.Toolkit.DataGridViewStyle.Sheet
        Me.GV_Gesamt.GridStyles.StyleBackground = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GridBackgroundSheet
        Me.GV_Gesamt.GridStyles.StyleColumn = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Gesamt.GridStyles.StyleDataCells = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Gesamt.GridStyles.StyleRow = ComponentFactory.Krypton.Toolkit.GridStyle.Sheet
        Me.GV_Gesamt.HideOuterBorders = True
        Me.GV_Gesamt.Location = New System.Drawing.Point(11, 72)
        Me.GV_Gesamt.MultiSelect = False
        Me.GV_Gesamt.Name = "GV_Gesamt"
        Me.GV_Gesamt.ReadOnly = True
        Me.GV_Gesamt.RowHeadersVisible = False
        Me.GV_Gesamt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GV_Gesamt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GV_Gesamt.ShowEditingIcon = False
        Me.GV_Gesamt.Size = New System.Drawing.Size(565, 73)
        Me.GV_Gesamt.StandardTab = True
        Me.GV_Gesamt.TabIndex = 47
        '
        'Column1
        '
        Me.Column1.Frozen = True
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 24
        '
        'Column2
        '
        Me.Column2.Frozen = True
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 600
        '
        'Button_Gesamt_Delete
        '
        Me.Button_Gesamt_Delete.Location = New System.Drawing.Point(582, 115)
        Me.Button_Gesamt_Delete.Name = "Button_Gesamt_Delete"
        Me.Button_Gesamt_Delete.Size = New System.Drawing.Size(232, 30)
        Me.Button_Gesamt_Delete.TabIndex = 46
        Me.Button_Gesamt_Delete.Tag = "\__Task komplett löschen__delete complete Task"
        Me.Button_Gesamt_Delete.Values.Image = My.Resources.Resources.deleteRed16
        Me.Button_Gesamt_Delete.Values.Text = "Task komplett löschen"
        '
        'Button_Gesamt_Edit
        '
        Me.Button_Gesamt_Edit.Location = New System.Drawing.Point(582, 72)
        Me.Button_Gesamt_Edit.Name = "Button_Gesamt_Edit"
        Me.Button_Gesamt_Edit.Size = New System.Drawing.Size(232, 30)
        Me.Button_Gesamt_Edit.TabIndex = 45
        Me.Button_Gesamt_Edit.Tag = "\__Task bearbeiten/neu__Task edit/new"
        Me.Button_Gesamt_Edit.Values.Image = My.Resources.Resources.Open_folder_16
        Me.Button_Gesamt_Edit.Values.Text = "Task bearbeiten/neu"
        '
        'NumericUpDown_Aufbewahrung
        '
        Me.NumericUpDown_Aufbewahrung.Location = New System.Drawing.Point(391, 19)
        Me.NumericUpDown_Aufbewahrung.Name = "NumericUpDown_Aufbewahrung"
        Me.NumericUpDown_Aufbewahrung.Size = New System.Drawing.Size(47, 22)
        Me.NumericUpDown_Aufbewahrung.TabIndex = 44
        '
        'Label56
        '
        Me.Label56.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label56.Location = New System.Drawing.Point(444, 18)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(37, 20)
        Me.Label56.TabIndex = 21
        Me.Label56.Tag = "\__Tage__Days"
        Me.Label56.Values.Text = "Tage"
        '
        'Label57
        '
        Me.Label57.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label57.Location = New System.Drawing.Point(65, 19)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(223, 20)
        Me.Label57.TabIndex = 20
        Me.Label57.Tag = "\__Aufbewahrungsdauer der Sicherungen:__Safekeeping duration on server:"
        Me.Label57.Values.Text = "Aufbewahrungsdauer der Sicherungen:"
        '
        'PictureBox_Gesamt
        '
        Me.PictureBox_Gesamt.Image = My.Resources.Resources.schedul_enabled
        Me.PictureBox_Gesamt.Location = New System.Drawing.Point(11, 18)
        Me.PictureBox_Gesamt.Name = "PictureBox_Gesamt"
        Me.PictureBox_Gesamt.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox_Gesamt.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_Gesamt.TabIndex = 17
        Me.PictureBox_Gesamt.TabStop = False
        '
        'Label55
        '
        Me.Label55.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label55.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label55.Location = New System.Drawing.Point(94, 40)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(96, 20)
        Me.Label55.StateNormal.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Label55.TabIndex = 23
        Me.Label55.Tag = "\__Planungszeiten:__schedule:"
        Me.Label55.Values.Text = "Planungszeiten:"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox14)
        Me.TabPage1.Controls.Add(Me.GroupBox13)
        Me.TabPage1.Location = New System.Drawing.Point(4, 19)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(840, 555)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "\__Tasks vor/nach-Dateisicherung__Tasks before/after-filebackup"
        Me.TabPage1.Text = "Tasks vor/nach-Dateisicherung"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.LBPATHS)
        Me.GroupBox6.Controls.Add(Me.Button6)
        Me.GroupBox6.Controls.Add(Me.Label7)
        Me.GroupBox6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox6.Location = New System.Drawing.Point(8, 293)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(824, 250)
        Me.GroupBox6.TabIndex = 30
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Tag = "\__zu sichernde zusätzliche Pfade__Additional paths to backup"
        Me.GroupBox6.Text = "zu sichernde zusätzliche Pfade"
        '
        'LBPATHS
        '
        Me.LBPATHS.Location = New System.Drawing.Point(123, 20)
        Me.LBPATHS.Name = "LBPATHS"
        Me.LBPATHS.Size = New System.Drawing.Size(660, 212)
        Me.LBPATHS.TabIndex = 28
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(780, 20)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(30, 29)
        Me.Button6.TabIndex = 27
        Me.Button6.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.Button6.Values.Text = ""
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(6, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 20)
        Me.Label7.TabIndex = 23
        Me.Label7.Tag = "\__Pfade:__Paths:"
        Me.Label7.Values.Text = "Pfad:"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Button8)
        Me.GroupBox14.Controls.Add(Me.NumericUpDownTasknach)
        Me.GroupBox14.Controls.Add(Me.Label45)
        Me.GroupBox14.Controls.Add(Me.TextBoxTasknach)
        Me.GroupBox14.Controls.Add(Me.Label46)
        Me.GroupBox14.Controls.Add(Me.TextBoxTasknachArg)
        Me.GroupBox14.Controls.Add(Me.Label48)
        Me.GroupBox14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox14.Location = New System.Drawing.Point(8, 157)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(824, 130)
        Me.GroupBox14.TabIndex = 29
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Tag = "\__Task ausführen nach der Sicherung__Task explain after the backup"
        Me.GroupBox14.Text = "Task ausführen nach der Sicherung"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(778, 19)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(30, 29)
        Me.Button8.TabIndex = 47
        Me.Button8.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.Button8.Values.Text = ""
        '
        'NumericUpDownTasknach
        '
        Me.NumericUpDownTasknach.Location = New System.Drawing.Point(735, 88)
        Me.NumericUpDownTasknach.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDownTasknach.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownTasknach.Name = "NumericUpDownTasknach"
        Me.NumericUpDownTasknach.Size = New System.Drawing.Size(73, 22)
        Me.NumericUpDownTasknach.TabIndex = 46
        Me.NumericUpDownTasknach.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label45
        '
        Me.Label45.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label45.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label45.Location = New System.Drawing.Point(6, 88)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(441, 20)
        Me.Label45.TabIndex = 22
        Me.Label45.Tag = "\__maximale Zeitspanne in Minuten, die auf die Beendigung gewartet werden soll:__t" & _
            "he maximum time span during minutes after which the task should be broken off:"
        Me.Label45.Values.Text = "maximale Zeitspanne in Minuten, die auf die Beendigung gewartet werden soll:"
        '
        'TextBoxTasknach
        '
        Me.TextBoxTasknach.Location = New System.Drawing.Point(195, 19)
        Me.TextBoxTasknach.Name = "TextBoxTasknach"
        Me.TextBoxTasknach.Size = New System.Drawing.Size(588, 20)
        Me.TextBoxTasknach.TabIndex = 21
        '
        'Label46
        '
        Me.Label46.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label46.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label46.Location = New System.Drawing.Point(6, 53)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(72, 20)
        Me.Label46.TabIndex = 20
        Me.Label46.Tag = "\__Argumente__Parameters"
        Me.Label46.Values.Text = "Argumente"
        '
        'TextBoxTasknachArg
        '
        Me.TextBoxTasknachArg.Location = New System.Drawing.Point(195, 53)
        Me.TextBoxTasknachArg.Name = "TextBoxTasknachArg"
        Me.TextBoxTasknachArg.Size = New System.Drawing.Size(613, 20)
        Me.TextBoxTasknachArg.TabIndex = 21
        '
        'Label48
        '
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label48.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label48.Location = New System.Drawing.Point(6, 19)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(68, 20)
        Me.Label48.TabIndex = 19
        Me.Label48.Tag = "\__Programm__Program"
        Me.Label48.Values.Text = "Programm"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Button7)
        Me.GroupBox13.Controls.Add(Me.NumericUpDownTaskvor)
        Me.GroupBox13.Controls.Add(Me.Label47)
        Me.GroupBox13.Controls.Add(Me.Label44)
        Me.GroupBox13.Controls.Add(Me.TextBoxTaskvorArg)
        Me.GroupBox13.Controls.Add(Me.Label43)
        Me.GroupBox13.Controls.Add(Me.TextBoxTaskvor)
        Me.GroupBox13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox13.Location = New System.Drawing.Point(8, 10)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(824, 130)
        Me.GroupBox13.TabIndex = 28
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Tag = "\__Task ausführen vor der Sicherung__Task explain before the backup"
        Me.GroupBox13.Text = "Task ausführen vor der Sicherung"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(778, 19)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(30, 29)
        Me.Button7.TabIndex = 46
        Me.Button7.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.Button7.Values.Text = ""
        '
        'NumericUpDownTaskvor
        '
        Me.NumericUpDownTaskvor.Location = New System.Drawing.Point(735, 88)
        Me.NumericUpDownTaskvor.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumericUpDownTaskvor.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownTaskvor.Name = "NumericUpDownTaskvor"
        Me.NumericUpDownTaskvor.Size = New System.Drawing.Size(73, 22)
        Me.NumericUpDownTaskvor.TabIndex = 45
        Me.NumericUpDownTaskvor.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label47
        '
        Me.Label47.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label47.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label47.Location = New System.Drawing.Point(6, 88)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(441, 20)
        Me.Label47.TabIndex = 22
        Me.Label47.Tag = "\__maximale Zeitspanne in Minuten, die auf die Beendigung gewartet werden soll:__t" & _
            "he maximum time span during minutes after which the task should be broken off:"
        Me.Label47.Values.Text = "maximale Zeitspanne in Minuten, die auf die Beendigung gewartet werden soll:"
        '
        'Label44
        '
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label44.Location = New System.Drawing.Point(6, 53)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(72, 20)
        Me.Label44.TabIndex = 20
        Me.Label44.Tag = "\__Argumente__Parameters"
        Me.Label44.Values.Text = "Argumente"
        '
        'TextBoxTaskvorArg
        '
        Me.TextBoxTaskvorArg.Location = New System.Drawing.Point(195, 53)
        Me.TextBoxTaskvorArg.Name = "TextBoxTaskvorArg"
        Me.TextBoxTaskvorArg.Size = New System.Drawing.Size(613, 20)
        Me.TextBoxTaskvorArg.TabIndex = 21
        '
        'Label43
        '
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label43.Location = New System.Drawing.Point(6, 19)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(68, 20)
        Me.Label43.TabIndex = 19
        Me.Label43.Tag = "\__Programm__Program"
        Me.Label43.Values.Text = "Programm"
        '
        'TextBoxTaskvor
        '
        Me.TextBoxTaskvor.Location = New System.Drawing.Point(195, 19)
        Me.TextBoxTaskvor.Name = "TextBoxTaskvor"
        Me.TextBoxTaskvor.Size = New System.Drawing.Size(588, 20)
        Me.TextBoxTaskvor.TabIndex = 21
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox9)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.Location = New System.Drawing.Point(4, 19)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(840, 555)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Tag = "\__Benachrichtigungen__Notifications"
        Me.TabPage5.Text = "Benachrichtigungen"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Button2)
        Me.GroupBox9.Controls.Add(Me.UD_smtp_port)
        Me.GroupBox9.Controls.Add(Me.CheckBox_ssl)
        Me.GroupBox9.Controls.Add(Me.TB_smtp_pw)
        Me.GroupBox9.Controls.Add(Me.Label41)
        Me.GroupBox9.Controls.Add(Me.Label42)
        Me.GroupBox9.Controls.Add(Me.TB_smtp_user)
        Me.GroupBox9.Controls.Add(Me.TB_smtp_empfaenger2)
        Me.GroupBox9.Controls.Add(Me.TB_smtp_empfaenger1)
        Me.GroupBox9.Controls.Add(Me.Label21)
        Me.GroupBox9.Controls.Add(Me.Label20)
        Me.GroupBox9.Controls.Add(Me.Label19)
        Me.GroupBox9.Controls.Add(Me.TB_smtp_absender)
        Me.GroupBox9.Controls.Add(Me.Label18)
        Me.GroupBox9.Controls.Add(Me.TB_smtp_server)
        Me.GroupBox9.Controls.Add(Me.Label17)
        Me.GroupBox9.Controls.Add(Me.RB_EM1)
        Me.GroupBox9.Controls.Add(Me.RB_EM2)
        Me.GroupBox9.Controls.Add(Me.RB_EM0)
        Me.GroupBox9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox9.Location = New System.Drawing.Point(8, 118)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(824, 420)
        Me.GroupBox9.TabIndex = 26
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Tag = "\__E-Mail Benachrichtigung__E-mail notification"
        Me.GroupBox9.Text = "E-Mail Benachrichtigung"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(618, 19)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(190, 39)
        Me.Button2.TabIndex = 47
        Me.Button2.Tag = "\__Testmail &Senden__&send test mail"
        Me.Button2.Values.Image = My.Resources.Resources.contact
        Me.Button2.Values.Text = "Testmail &Senden"
        '
        'UD_smtp_port
        '
        Me.UD_smtp_port.Location = New System.Drawing.Point(303, 143)
        Me.UD_smtp_port.Maximum = New Decimal(New Integer() {12000, 0, 0, 0})
        Me.UD_smtp_port.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UD_smtp_port.Name = "UD_smtp_port"
        Me.UD_smtp_port.Size = New System.Drawing.Size(68, 22)
        Me.UD_smtp_port.TabIndex = 46
        Me.UD_smtp_port.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'CheckBox_ssl
        '
        Me.CheckBox_ssl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox_ssl.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ShortText
        Me.CheckBox_ssl.Location = New System.Drawing.Point(406, 143)
        Me.CheckBox_ssl.Name = "CheckBox_ssl"
        Me.CheckBox_ssl.Size = New System.Drawing.Size(99, 20)
        Me.CheckBox_ssl.TabIndex = 43
        Me.CheckBox_ssl.Tag = "\__verwende SSL__use SSL"
        Me.CheckBox_ssl.Text = "verwende SSL"
        Me.CheckBox_ssl.Values.Text = "verwende SSL"
        '
        'TB_smtp_pw
        '
        Me.TB_smtp_pw.Location = New System.Drawing.Point(303, 215)
        Me.TB_smtp_pw.Name = "TB_smtp_pw"
        Me.TB_smtp_pw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.TB_smtp_pw.Size = New System.Drawing.Size(505, 20)
        Me.TB_smtp_pw.TabIndex = 41
        Me.TB_smtp_pw.UseSystemPasswordChar = True
        '
        'Label41
        '
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label41.Location = New System.Drawing.Point(17, 215)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(199, 20)
        Me.Label41.TabIndex = 40
        Me.Label41.Tag = "\__Benutzer Passwort (kann leer sein):__User password (can be empty):"
        Me.Label41.Values.Text = "Benutzer Passwort (kann leer sein):"
        '
        'Label42
        '
        Me.Label42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label42.Location = New System.Drawing.Point(17, 180)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(183, 20)
        Me.Label42.TabIndex = 39
        Me.Label42.Tag = "\__Benutzer Name (kann leer sein):__User ID (can be empty):"
        Me.Label42.Values.Text = "Benutzer Name (kann leer sein):"
        '
        'TB_smtp_user
        '
        Me.TB_smtp_user.Location = New System.Drawing.Point(303, 180)
        Me.TB_smtp_user.Name = "TB_smtp_user"
        Me.TB_smtp_user.Size = New System.Drawing.Size(505, 20)
        Me.TB_smtp_user.TabIndex = 38
        '
        'TB_smtp_empfaenger2
        '
        Me.TB_smtp_empfaenger2.Location = New System.Drawing.Point(303, 320)
        Me.TB_smtp_empfaenger2.Name = "TB_smtp_empfaenger2"
        Me.TB_smtp_empfaenger2.Size = New System.Drawing.Size(505, 20)
        Me.TB_smtp_empfaenger2.TabIndex = 37
        '
        'TB_smtp_empfaenger1
        '
        Me.TB_smtp_empfaenger1.Location = New System.Drawing.Point(303, 285)
        Me.TB_smtp_empfaenger1.Name = "TB_smtp_empfaenger1"
        Me.TB_smtp_empfaenger1.Size = New System.Drawing.Size(505, 20)
        Me.TB_smtp_empfaenger1.TabIndex = 36
        '
        'Label21
        '
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
    End Sub

End Class
