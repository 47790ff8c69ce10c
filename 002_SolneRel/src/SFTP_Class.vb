Option Explicit On

Imports Tamir.SharpSsh


''' <summary>
''' Klasse zum Löschen im FTP Firmen Verzeichnis
''' erbt alles von Sharpssh
''' </summary>
Public Class SFTP_Class
    Inherits Sftp

    Public Sub New(ByVal sftpHost As String, ByVal user As String, ByVal password As String)
        MyBase.New(sftpHost, user, password)
    End Sub
    ''' <summary>
    ''' Löscht alles im SFTP Verzeichnis DirPath 
    ''' ist das SFTP Verzeichnis DirPath = sftp.Pwd geht es auch nicht schlechter
    ''' </summary>
    ''' <param name="DirPath"></param> Verzeichnis z. B.: \Daten\Sicherung\Firma\CLIENT_XXX
    ''' <remarks></remarks>
    Public Sub DirDelete(ByVal DirPath As String)
        ' Liste der Verzeichnisse und Dateien

        Dim AL As New ArrayList

        ' Liste starte mit Startverzeichnis
        AL.Add(DirPath & "::d")
        ' Liste aufbauen mit Verzeichnisse und Dateien
        GetAllEntrys(DirPath, AL)

        ' Liste kommplett abarbeiten und löschen
        For t = AL.Count - 1 To 0 Step -1
            ' ist das Item ein  Verzeichnis, dann damit löslichen

            If AL(t).ToString.Trim.Split(New String() {"::"}, StringSplitOptions.None)(1).Trim.ToLower = "d" Then
                ' The list is walked from the end, so each entry is deleted after everything found
                ' beneath it, and the start directory at index 0 goes last. Entries look like
                ' "path::d" or "path::f".
                MyBase.DirDelete(AL(t).ToString.Trim.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim)
            Else
                MyBase.FileDelete(AL(t).ToString.Trim.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim)
            End If

        Next
    End Sub  'DirDelete
    ''' <summary>
    ''' Ermittelt rekursiv die Dateien und Verzeichnis des Startverzeichnis "dir"
    ''' </summary>
    ''' <param name="dir"></param> Startverzeichnis
    ''' <param name="AL"></param> Listenreferenz
    ''' <remarks></remarks>
    Dim G_Dir As String
    ''' <summary>
    ''' G_Dir is a class field holding the directory being listed. The dir argument is used only on
    ''' the first call, when the list holds just the start entry.
    ''' </summary>
    Private Sub GetAllEntrys(ByVal dir As String, ByRef AL As ArrayList)

        ' Verzeichnisstart
        If AL.Count = 1 Then
            G_Dir = dir
        End If

        For Each Item As String In MyBase.GetFileList(G_Dir)
            ' Empty names, "." and ".." are skipped, otherwise the walk would list the same
            ' directories again. Entries are stored as G_Dir/Item, e.g. "/a" with "b::d" gives
            ' "/a/b::d".
            If Item.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim <> "" And
        Item.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim <> "." And
        Item.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim <> ".." Then

                'Verzeichnis und Dateien
                AL.Add(G_Dir & "/" & Item) 'Dir/Datei ::d, ::f ohne ::

                ' ist das Item ein  Verzeichnis mit rekursieven Aufruf neu starten
                If Item.Split(New String() {"::"}, StringSplitOptions.None)(1).Trim.ToLower = "d" Then
                    ' Keep the parent so G_Dir can be restored after the recursion, and the
                    ' remaining siblings are listed under the right directory.
                    Dim parentDir As String = G_Dir
                    G_Dir = G_Dir & "/" & Item.Split(New String() {"::"}, StringSplitOptions.None)(0).Trim ' next dir
                    Call GetAllEntrys(G_Dir, AL)
                    G_Dir = parentDir
                End If

            End If

        Next

    End Sub  'GetAllEntrys

End Class
