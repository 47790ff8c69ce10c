''' <summary>
''' Collects login details in a localized dialog. On load it applies language and design settings,
''' sets the prompt and a title built with PNAME, and looks up the local administrators group under
''' its German or English name before reading its members. A radio button choice enables or disables
''' the username and password boxes and the account picker. The account picker fills the username
''' from a separate accounts dialog. When the form is activated with a username already present,
''' focus jumps to the password box, and a bare F1 opens a help topic; errors in these handlers are
''' caught and ignored.
''' </summary>
Public Class LoginForm

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#Region "Private Sub LoginForm_Activated"
    Private Sub LoginForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            ' Trim makes a whitespace-only username count as empty, so focus is not moved in that
            ' case.
            If UsernameTextBox.Text.Trim <> "" Then
                PasswordTextBox.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Private Sub LoginForm_KeyDown"
    Private Sub LoginForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Any modifier key or any key other than F1 leaves the event unhandled so normal
        ' processing continues; only a bare F1 reaches the help call.
        If e.Alt Or e.Control Or e.Shift Or (e.KeyCode <> Keys.F1) Then
            e.Handled = False
            Exit Sub
        End If

        Dim strHelp As String = ""

        Try
            Help.ShowHelp(Me, Helpfile, HelpNavigator.TopicId, "6")
            e.Handled = True

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Private Sub LoginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load"
    Private Sub LoginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            M_CCollection.SetLanguage(Me)
            M_Design.setDesignload(Me)
            Label1.Text = M_CCollection.GetResstring("FORMLOGIN_TIP")
            Me.Text = M_CCollection.GetResstring("FORMLOGIN_TEXT", PNAME)


            Dim sG As String = ""
            ' The German group name is tried first, then the English one; if neither exists,
            ' loading stops before the members are read.
            If Helper.LocalMachine.GroupExist("Administratoren") Then
                sG = "Administratoren"
            ElseIf Helper.LocalMachine.GroupExist("Administrators") Then
                sG = "Administrators"
            End If

            If sG = "" Then Exit Sub

            Dim mym As String() = Helper.LocalMachine.GetGroupMembers(sG)

        Catch ex As Exception

        End Try


    End Sub
#End Region

#Region "Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click"
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click, RadioButton2.Click
        ' This handler is shared by both radio buttons. With RadioButton1 checked, the credential
        ' boxes and the picker button are disabled; otherwise all three are enabled.
        If RadioButton1.Checked = True Then
            UsernameTextBox.Enabled = False
            PasswordTextBox.Enabled = False
            Button1.Enabled = False
        Else
            UsernameTextBox.Enabled = True
            PasswordTextBox.Enabled = True
            Button1.Enabled = True
        End If
    End Sub
#End Region

#Region "Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim f As New FormKonten
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If f.KDG1.RowCount > 0 Then
                ' Only the first cell of the first selected row becomes the username. Cancelling
                ' the dialog or selecting no row leaves the current text unchanged.
                If f.KDG1.SelectedRows.Count > 0 Then
                    UsernameTextBox.Text = f.KDG1.SelectedRows(0).Cells(0).Value.ToString
                End If
            End If
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        f.Dispose()
    End Sub
#End Region

#Region "Private Sub OK_Button_Click"
    ''' <summary>
    ''' OK and Cancel both only close the form; neither handler checks the entered values.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.Close()

    End Sub
#End Region

#Region "Private Sub Cancel_Button_Click"
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.Close()

    End Sub
#End Region


End Class 'Class LoginForm
