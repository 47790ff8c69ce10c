<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.RB_3 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.RB_2 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.RB_1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.RB = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.StatusBar1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ButtonRestore = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.ButtonEsc = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ButtonDir = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.LabelDir = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ButtonPath = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.LabelFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.GroupBox4)
        Me.KryptonPanel.Controls.Add(Me.StatusStrip1)
        Me.KryptonPanel.Controls.Add(Me.ButtonRestore)
        Me.KryptonPanel.Controls.Add(Me.ButtonEsc)
        Me.KryptonPanel.Controls.Add(Me.GroupBox3)
        Me.KryptonPanel.Controls.Add(Me.GroupBox1)
        Me.KryptonPanel.Controls.Add(Me.GroupBox2)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(561, 413)
        Me.KryptonPanel.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.RB_3)
        Me.GroupBox4.Controls.Add(Me.RB_2)
        Me.GroupBox4.Controls.Add(Me.RB_1)
        Me.GroupBox4.Controls.Add(Me.RB)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(540, 113)
        Me.GroupBox4.TabIndex = 54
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
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 391)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(561, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 53
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusBar1
        '
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(546, 17)
        Me.StatusBar1.Spring = True
        Me.StatusBar1.Text = "ToolStripStatusLabel1"
        Me.StatusBar1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonRestore
        '
        Me.ButtonRestore.AutoSize = True
        Me.ButtonRestore.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonRestore.Location = New System.Drawing.Point(10, 338)
        Me.ButtonRestore.Name = "ButtonRestore"
        Me.ButtonRestore.Size = New System.Drawing.Size(263, 41)
        Me.ButtonRestore.TabIndex = 51
        Me.ButtonRestore.Tag = "\__Datenbank wiederherstellen ...__Restore database now..."
        Me.ButtonRestore.Values.Image = My.Resources.Resources.db_restore_32
        Me.ButtonRestore.Values.Text = "Datenbank wiederherstellen ..."
        '
        'ButtonEsc
        '
        Me.ButtonEsc.AutoSize = True
        Me.ButtonEsc.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonEsc.Location = New System.Drawing.Point(287, 338)
        Me.ButtonEsc.Name = "ButtonEsc"
        Me.ButtonEsc.Size = New System.Drawing.Size(263, 41)
        Me.ButtonEsc.TabIndex = 50
        Me.ButtonEsc.Tag = "\__Schliessen__Close"
        Me.ButtonEsc.Values.Image = My.Resources.Resources.delete
        Me.ButtonEsc.Values.Text = "Schliessen"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.ButtonDir)
        Me.GroupBox3.Controls.Add(Me.LabelDir)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 199)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(540, 58)
        Me.GroupBox3.TabIndex = 34
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "\__Zielverzeichnis für die Datenbankdateien__Destination Folder for the MS SQL Da" & _
            "tabase files"
        Me.GroupBox3.Text = "Zielverzeichnis für die Datenbankdateien"
        '
        'ButtonDir
        '
        Me.ButtonDir.Location = New System.Drawing.Point(504, 19)
        Me.ButtonDir.Name = "ButtonDir"
        Me.ButtonDir.Size = New System.Drawing.Size(30, 29)
        Me.ButtonDir.TabIndex = 49
        Me.ButtonDir.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.ButtonDir.Values.Text = ""
        '
        'LabelDir
        '
        Me.LabelDir.Location = New System.Drawing.Point(6, 20)
        Me.LabelDir.Name = "LabelDir"
        Me.LabelDir.ReadOnly = True
        Me.LabelDir.Size = New System.Drawing.Size(504, 22)
        Me.LabelDir.TabIndex = 50
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 129)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(540, 64)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "\__Neuen Namen der wiederherzustellenden Datenbank angeben__Confirm new name of da" & _
            "tabase to restore"
        Me.GroupBox1.Text = "Neuen Namen der wiederherzustellenden Datenbank angeben"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(526, 22)
        Me.TextBox1.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.ButtonPath)
        Me.GroupBox2.Controls.Add(Me.LabelFile)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 263)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(540, 58)
        Me.GroupBox2.TabIndex = 31
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "\__Sicherungsdatei auswählen...__Select backup file..."
        Me.GroupBox2.Text = "Sicherungsdatei auswählen..."
        '
        'ButtonPath
        '
        Me.ButtonPath.Location = New System.Drawing.Point(504, 19)
        Me.ButtonPath.Name = "ButtonPath"
        Me.ButtonPath.Size = New System.Drawing.Size(30, 29)
        Me.ButtonPath.TabIndex = 48
        Me.ButtonPath.Values.Image = My.Resources.Resources.OpenToolStripMenuItem_Image
        Me.ButtonPath.Values.Text = ""
        '
        'LabelFile
        '
        Me.LabelFile.Location = New System.Drawing.Point(6, 20)
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.ReadOnly = True
        Me.LabelFile.Size = New System.Drawing.Size(504, 22)
        Me.LabelFile.TabIndex = 51
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "MSDE Backup (*.gsb)|*.gsb"
        Me.OpenFileDialog1.Title = "Backup Datei auswählen ..."
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "Zielverzeichnis für die Datenbankdateien auswählen ..."
        '
        'Form3
        '
        Me.AcceptButton = Me.ButtonRestore
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonEsc
        Me.ClientSize = New System.Drawing.Size(561, 413)
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form3"
        Me.Text = "DBSave Datenbanksicherung von einem anderen Server wiederherstellen"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonRestore As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonEsc As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonPath As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents ButtonDir As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusBar1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LabelDir As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents LabelFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_3 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents RB_2 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents RB_1 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents RB As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
End Class
