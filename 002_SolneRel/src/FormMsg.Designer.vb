<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMsg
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
		Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		Me.KryptonPanel1 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
		Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.TLP = New System.Windows.Forms.TableLayoutPanel()
		Me.B_Retry = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.B_Abort = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.B_OK = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.B_Escape = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.B_Ignore = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.B_Yes = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.B_NO = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonPanel.SuspendLayout()
		Me.TableLayoutPanel1.SuspendLayout()
		CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonPanel1.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TLP.SuspendLayout()
		Me.SuspendLayout()
		'
		'KryptonPanel
		'
		Me.KryptonPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonPanel.AutoSize = True
		Me.KryptonPanel.Controls.Add(Me.TableLayoutPanel1)
		Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
		Me.KryptonPanel.Name = "KryptonPanel"
		Me.KryptonPanel.Size = New System.Drawing.Size(342, 140)
		Me.KryptonPanel.TabIndex = 0
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel1.AutoSize = True
		Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
		Me.TableLayoutPanel1.ColumnCount = 2
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TableLayoutPanel1.Controls.Add(Me.KryptonPanel1, 1, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.TLP, 0, 1)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 2
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(326, 122)
		Me.TableLayoutPanel1.TabIndex = 5
		'
		'KryptonPanel1
		'
		Me.KryptonPanel1.AutoScroll = True
		Me.KryptonPanel1.Controls.Add(Me.Label1)
		Me.KryptonPanel1.Location = New System.Drawing.Point(58, 3)
		Me.KryptonPanel1.MaximumSize = New System.Drawing.Size(0, 480)
		Me.KryptonPanel1.Name = "KryptonPanel1"
		Me.KryptonPanel1.Size = New System.Drawing.Size(0, 25)
		Me.KryptonPanel1.TabIndex = 7
		'
		'Label1
		'
		Me.Label1.AutoEllipsis = True
		Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(10, 10)
		Me.Label1.Margin = New System.Windows.Forms.Padding(0)
		Me.Label1.MaximumSize = New System.Drawing.Size(750, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(111, 15)
		Me.Label1.Text = "KryptonWrapLabel1"
		'
		'PictureBox1
		'
		Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
		Me.PictureBox1.Image = My.Resources.Resources.msg_info
		Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox1.TabIndex = 1
		Me.PictureBox1.TabStop = False
		'
		'TLP
		'
		Me.TLP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TLP.AutoSize = True
		Me.TLP.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.TLP.ColumnCount = 7
		Me.TableLayoutPanel1.SetColumnSpan(Me.TLP, 2)
		Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.TLP.Controls.Add(Me.B_Retry, 0, 0)
		Me.TLP.Controls.Add(Me.B_Abort, 0, 0)
		Me.TLP.Controls.Add(Me.B_OK, 3, 0)
		Me.TLP.Controls.Add(Me.B_Escape, 6, 0)
		Me.TLP.Controls.Add(Me.B_Ignore, 2, 0)
		Me.TLP.Controls.Add(Me.B_Yes, 4, 0)
		Me.TLP.Controls.Add(Me.B_NO, 5, 0)
		Me.TLP.Location = New System.Drawing.Point(91, 76)
		Me.TLP.Margin = New System.Windows.Forms.Padding(3, 3, 25, 8)
		Me.TLP.Name = "TLP"
		Me.TLP.RowCount = 1
		Me.TLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TLP.Size = New System.Drawing.Size(210, 38)
		Me.TLP.TabIndex = 5
		'
		'B_Retry
		'
		Me.B_Retry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.B_Retry.DialogResult = System.Windows.Forms.DialogResult.Retry
      Me.B_Retry.Location = New System.Drawing.Point(50, 0)
      Me.B_Retry.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
      Me.B_Retry.Name = "B_Retry"
      Me.B_Retry.Size = New System.Drawing.Size(10, 34)
      Me.B_Retry.TabIndex = 4
      Me.B_Retry.Tag = "\__&Wiederholen__&Retry"
      Me.B_Retry.Values.Text = "&Wiederholen"
      Me.B_Retry.Visible = False
      '
      'B_Abort
      '
      Me.B_Abort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.B_Abort.DialogResult = System.Windows.Forms.DialogResult.Abort
      Me.B_Abort.Location = New System.Drawing.Point(20, 0)
      Me.B_Abort.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
      Me.B_Abort.Name = "B_Abort"
      Me.B_Abort.Size = New System.Drawing.Size(10, 34)
      Me.B_Abort.TabIndex = 3
      Me.B_Abort.Tag = "\__&Abbrechen__&Abort"
      Me.B_Abort.Values.Image = My.Resources.Resources.delete
      Me.B_Abort.Values.Text = "&Abbrechen"
      Me.B_Abort.Visible = False
      '
      'B_OK
      '
      Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.B_OK.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.B_OK.Location = New System.Drawing.Point(110, 0)
      Me.B_OK.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
      Me.B_OK.Name = "B_OK"
      Me.B_OK.Size = New System.Drawing.Size(10, 34)
      Me.B_OK.TabIndex = 0
      Me.B_OK.Values.Image = My.Resources.Resources.OK
      Me.B_OK.Values.Text = "&OK"
      Me.B_OK.Visible = False
      '
      'B_Escape
      '
      Me.B_Escape.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.B_Escape.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.B_Escape.Location = New System.Drawing.Point(200, 0)
      Me.B_Escape.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
      Me.B_Escape.Name = "B_Escape"
      Me.B_Escape.Size = New System.Drawing.Size(10, 34)
      Me.B_Escape.TabIndex = 1
      Me.B_Escape.Tag = "\__&Abbrechen__&Cancel"
      Me.B_Escape.Values.Image = My.Resources.Resources.delete
      Me.B_Escape.Values.Text = "&Abbrechen"
      Me.B_Escape.Visible = False
      '
      'B_Ignore
      '
      Me.B_Ignore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.B_Ignore.DialogResult = System.Windows.Forms.DialogResult.Ignore
      Me.B_Ignore.Location = New System.Drawing.Point(80, 0)
      Me.B_Ignore.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
      Me.B_Ignore.Name = "B_Ignore"
      Me.B_Ignore.Size = New System.Drawing.Size(10, 34)
      Me.B_Ignore.TabIndex = 5
      Me.B_Ignore.Tag = "\__&Ignorieren__&Ignore"
      Me.B_Ignore.Values.Text = "&Ignorieren"
      Me.B_Ignore.Visible = False
      '
      'B_Yes
      '
      Me.B_Yes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.B_Yes.DialogResult = System.Windows.Forms.DialogResult.Yes
      Me.B_Yes.Location = New System.Drawing.Point(140, 0)
      Me.B_Yes.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
      Me.B_Yes.Name = "B_Yes"
      Me.B_Yes.Size = New System.Drawing.Size(10, 34)
      Me.B_Yes.TabIndex = 2
      Me.B_Yes.Tag = "\__&Ja__&Yes"
      Me.B_Yes.Values.Text = "&Ja"
      Me.B_Yes.Visible = False
      '
      'B_NO
      '
      Me.B_NO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.B_NO.DialogResult = System.Windows.Forms.DialogResult.No
      Me.B_NO.Location = New System.Drawing.Point(170, 0)
      Me.B_NO.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
      Me.B_NO.Name = "B_NO"
      Me.B_NO.Size = New System.Drawing.Size(10, 34)
      Me.B_NO.TabIndex = 6
      Me.B_NO.Tag = "\__&Nein__&No"
      Me.B_NO.Values.Text = "&Nein"
      Me.B_NO.Visible = False
		'
		'FormMsg
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.ClientSize = New System.Drawing.Size(324, 137)
		Me.ControlBox = False
		Me.Controls.Add(Me.KryptonPanel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormMsg"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "FormMsg"
		CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonPanel.ResumeLayout(False)
		Me.KryptonPanel.PerformLayout()
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.TableLayoutPanel1.PerformLayout()
		CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonPanel1.ResumeLayout(False)
		Me.KryptonPanel1.PerformLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TLP.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents TLP As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents B_Escape As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents B_OK As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents B_Yes As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents B_Ignore As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents B_Retry As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents B_Abort As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents B_NO As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
  Friend WithEvents KryptonPanel1 As ComponentFactory.Krypton.Toolkit.KryptonPanel
End Class
