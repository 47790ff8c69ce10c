<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImpressum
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImpressum))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.LabelLIZ = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SeriennummerKopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.KryptonButton1 = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.TextBoxDescription = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.LabelCopyright = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.KryptonRichTextBox1 = New ComponentFactory.Krypton.Toolkit.KryptonRichTextBox
        Me.KryptonLabelLN = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonHeader1 = New ComponentFactory.Krypton.Toolkit.KryptonHeader
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.TableLayoutPanel.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.TableLayoutPanel)
        Me.KryptonPanel.Controls.Add(Me.KryptonHeader1)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(669, 450)
        Me.KryptonPanel.TabIndex = 0
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel.ColumnCount = 2
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 190.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Controls.Add(Me.LabelLIZ, 1, 1)
        Me.TableLayoutPanel.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.KryptonButton1, 1, 6)
        Me.TableLayoutPanel.Controls.Add(Me.TextBoxDescription, 0, 4)
        Me.TableLayoutPanel.Controls.Add(Me.LabelCopyright, 1, 0)
        Me.TableLayoutPanel.Controls.Add(Me.LinkLabel1, 1, 2)
        Me.TableLayoutPanel.Controls.Add(Me.KryptonRichTextBox1, 0, 5)
        Me.TableLayoutPanel.Controls.Add(Me.KryptonLabelLN, 1, 3)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(0, 33)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 7
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(669, 417)
        Me.TableLayoutPanel.TabIndex = 4
        '
        'LabelLIZ
        '
        Me.LabelLIZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LabelLIZ.ContextMenuStrip = Me.ContextMenuStrip1
        Me.LabelLIZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLIZ.Location = New System.Drawing.Point(190, 40)
        Me.LabelLIZ.Margin = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.LabelLIZ.Name = "LabelLIZ"
        Me.LabelLIZ.Size = New System.Drawing.Size(471, 35)
        Me.LabelLIZ.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLIZ.StateNormal.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.LabelLIZ.StateNormal.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.LabelLIZ.StateNormal.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.LabelLIZ.StateNormal.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.LabelLIZ.TabIndex = 16
        Me.LabelLIZ.Tag = ""
        Me.LabelLIZ.Values.Text = "Label1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SeriennummerKopierenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(205, 26)
        '
        'SeriennummerKopierenToolStripMenuItem
        '
        Me.SeriennummerKopierenToolStripMenuItem.Name = "SeriennummerKopierenToolStripMenuItem"
        Me.SeriennummerKopierenToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.SeriennummerKopierenToolStripMenuItem.Tag = "\__Freischaltcode Kopieren__copy Licencekey"
        Me.SeriennummerKopierenToolStripMenuItem.Text = "Freischaltcode Kopieren"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.logo_dbsave_ge
        Me.PictureBox1.Location = New System.Drawing.Point(0, 8)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0, 8, 0, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.TableLayoutPanel.SetRowSpan(Me.PictureBox1, 4)
        Me.PictureBox1.Size = New System.Drawing.Size(177, 120)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'KryptonButton1
        '
        Me.KryptonButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.KryptonButton1.Location = New System.Drawing.Point(564, 374)
        Me.KryptonButton1.Margin = New System.Windows.Forms.Padding(0, 8, 8, 5)
        Me.KryptonButton1.Name = "KryptonButton1"
        Me.KryptonButton1.Size = New System.Drawing.Size(97, 34)
        Me.KryptonButton1.TabIndex = 3
        Me.KryptonButton1.Values.Image = My.Resources.Resources.OK
        Me.KryptonButton1.Values.Text = "OK"
        '
        'TextBoxDescription
        '
        Me.TextBoxDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel.SetColumnSpan(Me.TextBoxDescription, 2)
        Me.TextBoxDescription.Location = New System.Drawing.Point(8, 136)
        Me.TextBoxDescription.Margin = New System.Windows.Forms.Padding(8, 0, 8, 7)
        Me.TextBoxDescription.Multiline = True
        Me.TextBoxDescription.Name = "TextBoxDescription"
        Me.TextBoxDescription.ReadOnly = True
        Me.TextBoxDescription.Size = New System.Drawing.Size(653, 93)
        Me.TextBoxDescription.TabIndex = 17
        Me.TextBoxDescription.TabStop = False
        Me.TextBoxDescription.Tag = "colorlabel"
        Me.TextBoxDescription.Text = resources.GetString("TextBoxDescription.Text")
        '
        'LabelCopyright
        '
        Me.LabelCopyright.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LabelCopyright.Location = New System.Drawing.Point(190, 10)
        Me.LabelCopyright.Margin = New System.Windows.Forms.Padding(0, 10, 8, 0)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(471, 30)
        Me.LabelCopyright.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.LabelCopyright.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.LabelCopyright.TabIndex = 19
        Me.LabelCopyright.Values.Text = "Copyright"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.LinkArea = New System.Windows.Forms.LinkArea(20, 44)
        Me.LinkLabel1.Location = New System.Drawing.Point(198, 83)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(8, 8, 8, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(463, 17)
        Me.LinkLabel1.TabIndex = 12
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Tag = "http://www.vendor-site.example"
        Me.LinkLabel1.Text = "DBSave im Internet: http://www.product-site.example/de/"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel1.UseCompatibleTextRendering = True
        '
        'KryptonRichTextBox1
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.KryptonRichTextBox1, 2)
        Me.KryptonRichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonRichTextBox1.Location = New System.Drawing.Point(8, 236)
        Me.KryptonRichTextBox1.Margin = New System.Windows.Forms.Padding(8, 0, 8, 7)
        Me.KryptonRichTextBox1.Name = "KryptonRichTextBox1"
        Me.KryptonRichTextBox1.ReadOnly = True
        Me.KryptonRichTextBox1.Size = New System.Drawing.Size(653, 123)
        Me.KryptonRichTextBox1.TabIndex = 21
        Me.KryptonRichTextBox1.Text = ""
        '
        'KryptonLabelLN
        '
        Me.KryptonLabelLN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.KryptonLabelLN.Location = New System.Drawing.Point(190, 105)
        Me.KryptonLabelLN.Margin = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.KryptonLabelLN.Name = "KryptonLabelLN"
        Me.KryptonLabelLN.Size = New System.Drawing.Size(471, 31)
        Me.KryptonLabelLN.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonLabelLN.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonLabelLN.StateNormal.ShortText.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.KryptonLabelLN.TabIndex = 22
        Me.KryptonLabelLN.Values.Text = "LIZENZNEHMER"
        '
        'KryptonHeader1
        '
        Me.KryptonHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonHeader1.Name = "KryptonHeader1"
        Me.KryptonHeader1.Size = New System.Drawing.Size(669, 33)
        Me.KryptonHeader1.StateNormal.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonHeader1.TabIndex = 3
        Me.KryptonHeader1.Values.Description = "Version {0}.{1:00}.{2:00}"
        Me.KryptonHeader1.Values.Heading = "Anmeldung"
        Me.KryptonHeader1.Values.Image = My.Resources.Resources.logo_firma_klein
        Me.KryptonHeader1.Values.ImageTransparentColor = System.Drawing.Color.White
        '
        'FormImpressum
        '
        Me.AcceptButton = Me.KryptonButton1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.KryptonButton1
        Me.ClientSize = New System.Drawing.Size(669, 450)
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImpressum"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "FormImpressum"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonHeader1 As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents KryptonButton1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelLIZ As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents TextBoxDescription As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SeriennummerKopierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelCopyright As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonRichTextBox1 As ComponentFactory.Krypton.Toolkit.KryptonRichTextBox
    Friend WithEvents KryptonLabelLN As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
