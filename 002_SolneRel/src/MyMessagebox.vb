' Shows a message through the custom FormMsg dialog instead of the standard message box. The text,
' caption, buttons, icon and default button are copied onto a new form, which is shown modally and
' then disposed, and the button the user pressed is returned.
Option Explicit On

''' <summary>
''' Klasse zum Anzeige von Meldungen
''' </summary>
Public Class MyMessagebox
    Public Shared Function Show(ByVal [M_Text] As String, Optional ByVal [M_Caption] As String = "", Optional ByVal [M_Buttons] As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal [M_Icon] As MessageBoxIcon = MessageBoxIcon.Information, Optional ByVal [M_DefaultButton] As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As Windows.Forms.DialogResult
        ' Einstellen der Defaultwerte
        Dim M_Msg As FormMsg = New FormMsg
        Dim res As Windows.Forms.DialogResult

        Try
            M_Msg.M_Text = [M_Text]
            M_Msg.M_Caption = [M_Caption]
            M_Msg.M_Buttons = [M_Buttons]
            M_Msg.M_DefaultButton = [M_DefaultButton]
            M_Msg.M_Icon = [M_Icon]

            ' Aufruf des Formulars
            res = M_Msg.ShowDialog()
            ' Freigabe des Formulars
            M_Msg.Dispose()

            ' Any exception raised while setting up or showing the form is swallowed, and OK is
            ' returned instead, so callers still get a result.
            Return res

        Catch ex As Exception
            ' unterdrückt Meldungen
            Return DialogResult.OK
        End Try
    End Function
End Class
