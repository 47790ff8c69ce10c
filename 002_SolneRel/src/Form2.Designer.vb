<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.ButtonRestore = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ButtonEsc = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusBar1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RB_3 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RB_2 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RB_1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RB = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LV1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.KryptonWrapLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.ComboBox1 = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.CheckBox1 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonPath = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.LabelFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.ButtonRestore)
        Me.KryptonPanel.Controls.Add(Me.ButtonEsc)
        Me.KryptonPanel.Controls.Add(Me.StatusStrip1)
        Me.KryptonPanel.Controls.Add(Me.GroupBox4)
        Me.KryptonPanel.Controls.Add(Me.GroupBox3)
        Me.KryptonPanel.Controls.Add(Me.GroupBox1)
        Me.KryptonPanel.Controls.Add(Me.GroupBox2)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(633, 612)
        Me.KryptonPanel.TabIndex = 0
        '
        'ButtonRestore
        '
        Me.ButtonRestore.AutoSize = True
        Me.ButtonRestore.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonRestore.Location = New System.Drawing.Point(35, 536)
        Me.ButtonRestore.Name = "ButtonRestore"
        Me.ButtonRestore.Size = New System.Drawing.Size(263, 41)
        Me.ButtonRestore.TabIndex = 49
        Me.ButtonRestore.Tag = "\__Datenbank wiederherstellen ...__Restore database now..."
        Me.ButtonRestore.Values.Image = My.Resources.Resources.db_restore_32
        Me.ButtonRestore.Values.Text = "Datenbank wiederherstellen ..."
        '
        'ButtonEsc
        '
        Me.ButtonEsc.AutoSize = True
        Me.ButtonEsc.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonEsc.Location = New System.Drawing.Point(329, 536)
        Me.ButtonEsc.Name = "ButtonEsc"
        Me.ButtonEsc.Size = New System.Drawing.Size(263, 41)
        Me.ButtonEsc.TabIndex = 48
        Me.ButtonEsc.Tag = "\__Schliessen__Close"
        Me.ButtonEsc.Values.Image = My.Resources.Resources.delete
        Me.ButtonEsc.Values.Text = "Schliessen"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.Transparent
        Me.StatusStrip1.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 590)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(633, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 34
        Me.StatusStrip1.Text = "Bereit"
        '
        'StatusBar1
        '
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(618, 17)
        Me.StatusBar1.Spring = True
        Me.StatusBar1.Text = "Bereit"
        Me.StatusBar1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.RB_3)
        Me.GroupBox4.Controls.Add(Me.RB_2)
        Me.GroupBox4.Controls.Add(Me.RB_1)
        Me.GroupBox4.Controls.Add(Me.RB)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(611, 113)
        Me.GroupBox4.TabIndex = 33
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Tag = "\__Serverinstanz auswählen__Select MS SQL Server Instance"
        Me.GroupBox4.Text = "Serverinstanz auswählen"
        '
        'RB_3
        '
        Me.RB_3.Location = New System.Drawing.Point(8, 83)
        Me.RB_3.Name = "RB_3"
        Me.RB_3.Size = New System.Drawing.Size(91, 19)
        Me.RB_3.TabIndex = 3
        Me.RB_3.Values.Text = "RadioButton2"
        '
        'RB_2
        '
        Me.RB_2.Location = New System.Drawing.Point(8, 61)
        Me.RB_2.Name = "RB_2"
        Me.RB_2.Size = New System.Drawing.Size(91, 19)
        Me.RB_2.TabIndex = 2
        Me.RB_2.Values.Text = "RadioButton2"
        '
        'RB_1
        '
        Me.RB_1.Location = New System.Drawing.Point(8, 39)
        Me.RB_1.Name = "RB_1"
        Me.RB_1.Size = New System.Drawing.Size(91, 19)
        Me.RB_1.TabIndex = 1
        Me.RB_1.Values.Text = "RadioButton2"
        '
        'RB
        '
        Me.RB.Checked = True
        Me.RB.Location = New System.Drawing.Point(8, 19)
        Me.RB.Name = "RB"
        Me.RB.Size = New System.Drawing.Size(91, 19)
        Me.RB.TabIndex = 0
        Me.RB.Values.Text = "RadioButton1"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.LV1)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 254)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(611, 210)
        Me.GroupBox3.TabIndex = 32
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "\__Automatischer Modus__Auto mode"
        Me.GroupBox3.Text = "Automatischer Modus"
        '
        'LV1
        '
        Me.LV1.BackColor = System.Drawing.SystemColors.Window
        Me.LV1.CheckBoxes = True
        Me.LV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.LV1.FullRowSelect = True
        Me.LV1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV1.Location = New System.Drawing.Point(8, 19)
        Me.LV1.MultiSelect = False
        Me.LV1.Name = "LV1"
        Me.LV1.Size = New System.Drawing.Size(593, 179)
        Me.LV1.SmallImageList = Me.ImageList1
        Me.LV1.TabIndex = 26
        Me.LV1.UseCompatibleStateImageBehavior = False
        Me.LV1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "\__Auswahl__Select"
        Me.ColumnHeader1.Text = "Auswahl"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "\__Nr.__No."
        Me.ColumnHeader2.Text = "Nr."
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Tag = "\__letzte Gesamtsicherung__Date last full backup"
        Me.ColumnHeader3.Text = "letzte Gesamtsicherung"
        Me.ColumnHeader3.Width = 216
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Tag = "\__letzte differentielle Sicherung__Date last diff. backup"
        Me.ColumnHeader4.Text = "letzte differentielle Sicherung"
        Me.ColumnHeader4.Width = 216
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "haupt.gif")
        Me.ImageList1.Images.SetKeyName(1, "neben.gif")
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.KryptonWrapLabel1)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 127)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(611, 121)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "\__wiederherzustellende Datenbanken auswählen__Select database to restore"
        Me.GroupBox1.Text = "wiederherzustellende Datenbanken auswählen"
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.AutoSize = False
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(33, 62)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(578, 52)
        Me.KryptonWrapLabel1.Tag = resources.GetString("KryptonWrapLabel1.Tag")
        Me.KryptonWrapLabel1.Text = "konsistent wiederherstellen (muss für die jeweils letzte differentielle oder die " & _
            "einzige Vollsicherung ausgewählt werden)"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.DropDownWidth = 499
        Me.ComboBox1.Location = New System.Drawing.Point(8, 27)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(593, 22)
        Me.ComboBox1.TabIndex = 2
        '
        'CheckBox1
        '
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(11, 70)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(19, 13)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Tag = ""
        Me.CheckBox1.Values.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.ButtonPath)
        Me.GroupBox2.Controls.Add(Me.LabelFile)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 471)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(610, 59)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "\__Sicherungsdatei auswählen...__Select backup file..."
        Me.GroupBox2.Text = "Sicherungsdatei auswählen..."
        '
        'ButtonPath
        '
        Me.ButtonPath.Location = New System.Drawing.Point(570, 19)
        Me.ButtonPath.Name = "ButtonPath"
        Me.ButtonPath.Size = New System.Drawing.Size(30, 29)
        Me.ButtonPath.TabIndex = 47
        Me.ButtonPath.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.ButtonPath.Values.Text = ""
        '
        'LabelFile
        '
        Me.LabelFile.Location = New System.Drawing.Point(8, 19)
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.ReadOnly = True
        Me.LabelFile.Size = New System.Drawing.Size(572, 22)
        Me.LabelFile.TabIndex = 51
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "MSDE Backup (*.dat)|*.dat"
        Me.OpenFileDialog1.Title = "Backup Datei auswählen ..."
        '
        'Form2
        '
        Me.AcceptButton = Me.ButtonRestore
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonEsc
        Me.ClientSize = New System.Drawing.Size(633, 612)
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.Text = "Form2"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_1 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents RB As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents LV1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusBar1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ComboBox1 As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents ButtonPath As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonEsc As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonRestore As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents RB_3 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents RB_2 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents LabelFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents KryptonWrapLabel1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
End Class
