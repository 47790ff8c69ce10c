<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.Button1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Cancel_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.OK_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.RadioButton1 = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.UsernameLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.PasswordLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.UsernameTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.PasswordTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.Button1)
        Me.KryptonPanel.Controls.Add(Me.Cancel_Button)
        Me.KryptonPanel.Controls.Add(Me.OK_Button)
        Me.KryptonPanel.Controls.Add(Me.GroupBox1)
        Me.KryptonPanel.Controls.Add(Me.UsernameLabel)
        Me.KryptonPanel.Controls.Add(Me.PasswordLabel)
        Me.KryptonPanel.Controls.Add(Me.UsernameTextBox)
        Me.KryptonPanel.Controls.Add(Me.PasswordTextBox)
        Me.KryptonPanel.Controls.Add(Me.Label1)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(608, 358)
        Me.KryptonPanel.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.AutoSize = True
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(393, 210)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(192, 46)
        Me.Button1.TabIndex = 21
        Me.Button1.Tag = "\__Konto auswählen...__Select Account..."
        Me.Button1.Values.Image = My.Resources.Resources.users
        Me.Button1.Values.Text = "Konto auswählen..."
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(346, 296)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(136, 50)
        Me.Cancel_Button.TabIndex = 20
        Me.Cancel_Button.Tag = "\__&Abbrechen__C&ancel"
        Me.Cancel_Button.Values.Image = My.Resources.Resources.delete
        Me.Cancel_Button.Values.Text = "&Abbrechen"
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(133, 296)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(136, 50)
        Me.OK_Button.TabIndex = 19
        Me.OK_Button.Values.Image = My.Resources.Resources.OK
        Me.OK_Button.Values.Text = "&Ok"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(21, 132)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(564, 72)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "\__Konto auswählen__Select Account"
        Me.GroupBox1.Text = "Konto auswählen"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(21, 40)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(102, 19)
        Me.RadioButton2.TabIndex = 13
        Me.RadioButton2.Tag = "\__anderes Konto...__another Account..."
        Me.RadioButton2.Values.Text = "anderes Konto..."
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(21, 19)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(87, 19)
        Me.RadioButton1.TabIndex = 12
        Me.RadioButton1.Values.Text = "Local System"
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Location = New System.Drawing.Point(21, 210)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(90, 19)
        Me.UsernameLabel.TabIndex = 10
        Me.UsernameLabel.Tag = "\__Benutzer &Name:__&User ID:"
        Me.UsernameLabel.Values.Text = "Benutzer &Name:"
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Location = New System.Drawing.Point(21, 253)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(104, 19)
        Me.PasswordLabel.TabIndex = 12
        Me.PasswordLabel.Tag = "\__Benutzer &Passwort:__User &password:"
        Me.PasswordLabel.Values.Text = "Benutzer &Passwort:"
        '
        'UsernameTextBox
        '
        Me.UsernameTextBox.Enabled = False
        Me.UsernameTextBox.Location = New System.Drawing.Point(167, 210)
        Me.UsernameTextBox.Name = "UsernameTextBox"
        Me.UsernameTextBox.Size = New System.Drawing.Size(220, 22)
        Me.UsernameTextBox.TabIndex = 11
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Enabled = False
        Me.PasswordTextBox.Location = New System.Drawing.Point(167, 253)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(220, 22)
        Me.PasswordTextBox.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.AutoSize = False
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(76, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(76, Byte), Integer))
        Me.Label1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.Label1.Location = New System.Drawing.Point(21, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(564, 118)
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'LoginForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(608, 358)
        Me.ControlBox = False
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginForm"
        Me.ShowInTaskbar = False
        Me.Text = "LoginForm"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UsernameLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents PasswordLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents UsernameTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents PasswordTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Cancel_Button As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents OK_Button As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Button1 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents RadioButton2 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Friend WithEvents RadioButton1 As ComponentFactory.Krypton.Toolkit.KryptonRadioButton

End Class
