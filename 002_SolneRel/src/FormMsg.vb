' Shows a message-box-style dialog whose text, caption, button set, default button and icon come
' from public fields that the caller sets before showing the form. Load copies and trims the text,
' makes the requested buttons visible, gives the default one first tab order, and picks an image
' and system sound for the icon. On first activation the panel is sized around the label and the
' form is centred on the primary screen.
Imports System.Net.Mail
Imports System.DateTime
Imports ComponentFactory.Krypton.Toolkit

Public Class FormMsg
  Inherits ComponentFactory.Krypton.Toolkit.KryptonForm
  ''' <summary>
  ''' Load reads these fields, so they must be assigned before the form is shown.
  ''' </summary>
  Public M_Text As String = ""
  Public M_Caption As String = ""
  Public M_Buttons As MessageBoxButtons
  Public M_Icon As MessageBoxIcon
  Public M_DefaultButton As MessageBoxDefaultButton
  Public M_DialogResult As System.Windows.Forms.DialogResult

  Private Sub SetAutoScrollMargins()
    Try
      ' The panel is kept 30 pixels larger than the label in each direction; for example, a 300x80
      ' label gives a 330x110 panel.
      KryptonPanel1.Width = Label1.Width + 30
      KryptonPanel1.Height = Label1.Height + 30

      ' The result is a Double, which CInt rounds half to even; for example, (1920 - 401) / 2 =
      ' 759.5 becomes 760.
      Left = CInt((Screen.PrimaryScreen.WorkingArea.Width - Width) / 2)
      Top = CInt((Screen.PrimaryScreen.WorkingArea.Height - Height) / 2)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' This flag limits sizing and centring to the first Activated event.
  ''' </summary>
  Private M_Centred As Boolean = False

  ''' <summary>
  ''' This runs on every activation, but sizes and centres the dialog only the first time, so a
  ''' position the user picks afterwards is kept.
  ''' </summary>
  Private Sub FormMsg_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
    If M_Centred Then Return
    M_Centred = True
    SetAutoScrollMargins()
  End Sub


  Private Sub FormMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Try
      ' Language and design settings are applied before the message text and caption are assigned,
      ' so those assignments come last.
      M_CCollection.SetLanguage(Me)
      M_Design.setDesignload(Me)
      Label1.Text = M_Text.Trim
      Text = M_Caption.Trim

      ' Each case shows only the buttons for that set. The default button is marked by giving it
      ' TabIndex 0, so it is first in tab order.
      Select Case M_Buttons
        Case MessageBoxButtons.AbortRetryIgnore
          B_Abort.Visible = True
          B_Retry.Visible = True
          B_Ignore.Visible = True
          B_Abort.AutoSize = True
          B_Retry.AutoSize = True
          B_Ignore.AutoSize = True

          ' AutoSize lets long translated captions widen the buttons, and the minimum keeps short
          ' ones at 90x36.
          B_Abort.MinimumSize = New Size(90, 36)
          B_Retry.MinimumSize = New Size(90, 36)
          B_Ignore.MinimumSize = New Size(90, 36)

          Select Case M_DefaultButton
            Case MessageBoxDefaultButton.Button1
              B_Abort.TabIndex = 0
            Case MessageBoxDefaultButton.Button2
              B_Retry.TabIndex = 0
            Case MessageBoxDefaultButton.Button3
              B_Ignore.TabIndex = 0
          End Select

        Case MessageBoxButtons.OK
          B_OK.Visible = True
          B_OK.AutoSize = True
          B_OK.MinimumSize = New Size(90, 36)
          B_OK.TabIndex = 0

        Case MessageBoxButtons.OKCancel
          B_OK.Visible = True
          B_Escape.Visible = True
          B_OK.AutoSize = True
          B_Escape.AutoSize = True
          B_OK.MinimumSize = New Size(90, 36)
          B_Escape.MinimumSize = New Size(90, 36)
          Select Case M_DefaultButton
            Case MessageBoxDefaultButton.Button1
              B_OK.TabIndex = 0
            Case MessageBoxDefaultButton.Button2
              B_Escape.TabIndex = 0
          End Select

        Case MessageBoxButtons.RetryCancel
          B_Retry.Visible = True
          B_Escape.Visible = True
          B_Retry.AutoSize = True
          B_Escape.AutoSize = True
          B_Retry.MinimumSize = New Size(90, 36)
          B_Escape.MinimumSize = New Size(90, 36)

          Select Case M_DefaultButton
            Case MessageBoxDefaultButton.Button1
              B_Retry.TabIndex = 0
            Case MessageBoxDefaultButton.Button2
              B_Escape.TabIndex = 0
          End Select

        Case MessageBoxButtons.YesNo
          B_Yes.Visible = True
          B_NO.Visible = True
          B_Yes.AutoSize = True
          B_NO.AutoSize = True
          B_Yes.MinimumSize = New Size(90, 36)
          B_NO.MinimumSize = New Size(90, 36)

          Select Case M_DefaultButton
            Case MessageBoxDefaultButton.Button1
              B_Yes.TabIndex = 0
            Case MessageBoxDefaultButton.Button2
              B_NO.TabIndex = 0
          End Select

        Case MessageBoxButtons.YesNoCancel
          B_Yes.Visible = True
          B_NO.Visible = True
          B_Escape.Visible = True
          B_Yes.AutoSize = True
          B_NO.AutoSize = True
          B_Escape.AutoSize = True

          B_Yes.MinimumSize = New Size(90, 36)
          B_NO.MinimumSize = New Size(90, 36)
          B_Escape.MinimumSize = New Size(90, 36)

          Select Case M_DefaultButton
            Case MessageBoxDefaultButton.Button1
              B_Yes.TabIndex = 0
            Case MessageBoxDefaultButton.Button2
              B_NO.TabIndex = 0
            Case MessageBoxDefaultButton.Button3
              B_Escape.TabIndex = 0
          End Select

          ' Only the YesNoCancel set maps the Esc key to B_Escape.
          CancelButton = B_Escape

      End Select

      ' The enum's Information, Hand/Stop and Warning values equal Asterisk, Error and
      ' Exclamation, so they match these cases too.
      Select Case M_Icon
        Case MessageBoxIcon.Asterisk
          PictureBox1.Image = My.Resources.msg_info
          My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Asterisk)
        Case MessageBoxIcon.Error
          PictureBox1.Image = My.Resources.msg_error
          My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Hand)
        Case MessageBoxIcon.Exclamation
          PictureBox1.Image = My.Resources.msg_ex
          My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
        Case MessageBoxIcon.Question
          PictureBox1.Image = My.Resources.msg_question
          My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Question)
        ' This also covers MessageBoxIcon.None, which hides the picture and gives a plain beep.
        Case Else
          PictureBox1.Visible = False
          Beep()
      End Select
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' InitializeComponent creates the controls, so they exist before Load configures them.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    InitializeComponent()
  End Sub

End Class
