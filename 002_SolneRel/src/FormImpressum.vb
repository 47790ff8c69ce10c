Public Class FormImpressum

    ' Values of M_CCollection.Lang.
    Private Enum Lang
        German = 0
        English = 1
    End Enum

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FormImpressum_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            Call M_CCollection.SetLanguage(Me, ContextMenuStrip1)
            '=======================================================
            Call M_Design.setDesignload(Me)
            Me.Text = M_CCollection.GetResstring("About", PNAME)
            KryptonHeader1.Text = PNAME
            Call GETFileVersion(Application.ExecutablePath)
            ' The year range is only appended after 2010: in 2010 this gives " 2010", and in 2024
            ' it gives " 2010-2024".
            LabelCopyright.Text = My.Application.Info.Copyright & " 2010" & IIf(Now.Year.ToString("0000") = "2010", "", "-" & Now.Year.ToString("0000"))
            TextBoxDescription.Text = M_CCollection.GetResstring("ABOUT_BESCHREIBUNG")
            LinkLabel1.Text = M_CCollection.GetResstring("PNAME_ON_NET", PNAME)

            LinkLabel1.Tag = "http://www.product-site.example/" & IIf(M_CCollection.Lang = Lang.German, "de", "en") & "/"
            ' This assumes the localized text ends with the URL itself. Only the last Tag-length
            ' characters become clickable, so for a 40-character text and a 30-character Tag,
            ' characters 10 to 39 form the link.
            LinkLabel1.LinkArea = New System.Windows.Forms.LinkArea(LinkLabel1.Text.Length - LinkLabel1.Tag.ToString.Length, LinkLabel1.Tag.ToString.Length)
            KryptonRichTextBox1.Rtf = My.Resources.license
            Select Case M_CCollection.Lang
                Case Lang.German
                    PictureBox1.Image = My.Resources.logo_dbsave_ge
                Case Lang.English
                    PictureBox1.Image = My.Resources.logo_dbsave_en
            End Select
            KryptonLabelLN.Text = ""

            ' For -1 and 0, KryptonLabelLN stays empty. Case 0 also replaces the description and
            ' header image. Case 1 and every other value show LIZ, SN and LIZENZNEHMER, and differ
            ' only in the resource key.
            Select Case M_Dbfunction.LIZ
                Case -1
                    LabelLIZ.Text = "Freeware"
                Case 0
                    LabelLIZ.Text = M_CCollection.GetResstring("LIZ_ABOUT_LABEL_CT", DB_CONN.SN)

                    TextBoxDescription.Text = M_CCollection.GetResstring("ABOUT_BESCHREIBUNG_CT")
                    KryptonHeader1.Values.Image = My.Resources.logo_firma_klein_CT

                Case 1
                    LabelLIZ.Text = M_CCollection.GetResstring("LIZ_ABOUT_LABEL1", LIZ.ToString.Trim, DB_CONN.SN)
                    KryptonLabelLN.Text = LIZENZNEHMER
                Case Else

                    LabelLIZ.Text = M_CCollection.GetResstring("LIZ_ABOUT_LABEL", LIZ.ToString.Trim, DB_CONN.SN)
                    KryptonLabelLN.Text = LIZENZNEHMER
            End Select
        Catch
        End Try

    End Sub

    Private Sub GETFileVersion(ByVal File As String)
        Dim fileversion As FileVersionInfo = FileVersionInfo.GetVersionInfo(File)
        ' The designer Description must contain {0}, {1} and {2}. Because the formatted result
        ' overwrites it, a second call would find no placeholders left.
        KryptonHeader1.Values.Description = String.Format(KryptonHeader1.Values.Description, fileversion.FileMajorPart, fileversion.FileMinorPart, fileversion.FileBuildPart)
    End Sub
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KryptonButton1.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            If CType(sender, Windows.Forms.LinkLabel).Tag Is Nothing Then
                Exit Sub
            End If
            Process.Start(CType(sender, Windows.Forms.LinkLabel).Tag.ToString.Trim)
        Catch Mye As Exception
        End Try
    End Sub

    Private Sub SeriennummerKopierenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SeriennummerKopierenToolStripMenuItem.Click
        Try
            ' Any clipboard exception is swallowed, so a failed copy gives no feedback.
            My.Computer.Clipboard.SetText(DB_CONN.SN.Trim)
        Catch Mye As Exception
        End Try
    End Sub
End Class
