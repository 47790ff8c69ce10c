Imports System.ComponentModel
Imports ComponentFactory.Krypton.Toolkit

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPATHS
    Inherits KryptonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPATHS))
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.Cancel_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.OK_Button = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KTV = New SolneRel.CustomTreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(Me.components)
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.Cancel_Button)
        Me.KryptonPanel.Controls.Add(Me.OK_Button)
        Me.KryptonPanel.Controls.Add(Me.KTV)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.Size = New System.Drawing.Size(745, 457)
        Me.KryptonPanel.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(394, 409)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(118, 31)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Tag = "\__&Abbrechen__&Cancel"
        Me.Cancel_Button.Values.Image = My.Resources.Resources.delete
        Me.Cancel_Button.Values.Text = "&Abbrechen"
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(215, 409)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(118, 31)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Values.Image = My.Resources.Resources.OK
        Me.OK_Button.Values.Text = "&Ok"
        '
        'KTV
        '
        Me.KTV.CheckBoxes = True
        Me.KTV.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.KTV.ImageIndex = 0
        Me.KTV.ImageList = Me.ImageList1
        Me.KTV.Location = New System.Drawing.Point(13, 13)
        Me.KTV.Name = "KTV"
        Me.KTV.SelectedImageIndex = 0
        Me.KTV.Size = New System.Drawing.Size(720, 380)
        Me.KTV.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "drive.png")
        Me.ImageList1.Images.SetKeyName(1, "folder.png")
        Me.ImageList1.Images.SetKeyName(2, "file.png")
        '
        'FormPATHS
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(745, 457)
        Me.Controls.Add(Me.KryptonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPATHS"
        Me.Text = "FormPATHS"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents KTV As SolneRel.CustomTreeView
    Friend WithEvents Cancel_Button As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents OK_Button As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
