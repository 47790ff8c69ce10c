' Fills grid KDG1 with the members of the local administrators group and closes with OK when a
' member row is double-clicked; F1 opens help topic 6.
Imports System
Imports System.Net.Dns
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports System.Security.Principal

Public Class FormKonten
    Private Sub FormKonten_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only a bare F1 (key code 112) is handled; any other key or modifier combination passes
        ' through.
        If e.Alt Or e.Control Or e.Shift Or e.KeyCode <> 112 Then
            e.Handled = False
            Exit Sub
        End If
        Dim strTxt As String = ""
        Try
            Call Help.ShowHelp(Me, SolneRel.M_Dbfunction.Helpfile, HelpNavigator.TopicId, "6")
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub
    Private Sub FormKonten_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call M_CCollection.SetLanguage(Me)

            Call M_Design.setDesignload(Me)
            Me.Text = M_CCollection.GetResstring("FORMTITEL_TEXT", PNAME)

            Dim strGroup As String = ""
            Dim VLH As Integer
            Dim strM() As String

            KDG1.Rows.Clear()


            ' locale Gruppe herausfinden
            If SolneRel.Helper.LocalMachine.GroupExist("Administratoren") = True Then
                strGroup = "Administratoren"
            ElseIf SolneRel.Helper.LocalMachine.GroupExist("Administrators") = True Then
                strGroup = "Administrators"
            End If
            If strGroup = "" Then Exit Sub
            ' locale Gruppe auslesen
            strM = SolneRel.Helper.LocalMachine.GetGroupMembers(strGroup)
            ' A Nothing member list also leaves the grid empty; otherwise each member becomes a
            ' one-cell row.
            If IsNothing(strM) = True Then Exit Sub
            For VLH = 0 To strM.GetUpperBound(0)
                KDG1.Rows.Add(New String() {strM(VLH)})
            Next
        Catch ex As Exception
            ' Any failure while loading is shown to the user instead of propagating out of the
            ' Load event.
            MyMessagebox.Show(ex.Message, PNAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub KDG1_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles KDG1.CellMouseDoubleClick
        ' Row index -1 is the column header, so double-clicking the header does not close the
        ' dialog.
        If e.RowIndex < 0 Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
