' Creates or deletes one shortcut named after the APPTITLE parameter, using parameters from the
' install context. AU chooses between the all-users folders under HKEY_LOCAL_MACHINE and the
' current user's folders under HKEY_CURRENT_USER. LINKAUTO selects the startup folder and LINKDESC
' the desktop, and LINKDESC wins when both are "1". Install points the shortcut at APPTITLE.exe in
' APPPATH, and CreateShortcut writes it through the Shell32 COM API. Uninstall first kills the
' processes named APPTITLE and then deletes the .lnk from the folder Install would choose. Both
' methods swallow their errors and then call the base implementation.
Imports System.ComponentModel
Imports System.Configuration.Install
''' <summary>
''' RunInstaller(True) lets installer tools such as InstallUtil or setup custom actions instantiate
''' this class.
''' </summary>
<RunInstaller(True)>
Public Class InstallerShortcut
    Inherits System.Configuration.Install.Installer

    Public Sub New()
        MyBase.New()

        'Diese Methodik ist für das "ComponentDesigner"-Design erforderlich.
        InitializeComponent()
        'Für unseren speziellen Fall sporadisch hinzugefügt!
        Me.Installers.AddRange(Installers)
    End Sub

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Komponenten-Designer benötigt
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die nachfolgende Prozedur ist für den Komponenten-Designer erforderlich
    'Das Bearbeiten ist mit dem Komponenten-Designer möglich.
    'Nicht mit dem Code-Editor bearbeiten.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Creates or overwrites the .lnk at sLinkFile through Shell32. Because of On Error Resume
    ''' Next, any failing step is skipped silently and the method never throws. sLinkFile must be a
    ''' full path containing a directory separator.
    ''' </summary>
    Public Sub CreateShortcut ( _
        ByVal sLinkFile As String, _
        ByVal sTargetFile As String, _
        Optional ByVal sICOFile As String = "", _
        Optional ByVal sArguments As String = "", _
        Optional ByVal sDescription As String = "", _
        Optional ByVal sWorkingDir As String = "")
        ' 
        ' // Funktion zum Erzeugen von Verknüpfungen via Shell-API.
        ' // Muss einen Verweis auf die Shell-API gesezt haben.
        ' // Oder Strg+Shift+A drücken und als COM-Komponente 
        ' // Microsoft Shell Controls And Automation einbinden.
        ' 
        Dim iLinkFile As Integer
        Dim oShell As New Shell32.Shell
        Dim oLink As Shell32.ShellLinkObject
        Dim oDir As Shell32.Folder
        Dim sPath As String
        Dim sFileName As String
        ' From here on, a failing statement is skipped and execution continues with the next one.
        ' A null oDir or oLink therefore just makes the following calls fail quietly.
        On Error Resume Next
        ' '    // Ordner und Datei aussortieren.
        sPath = Left$(sLinkFile, InStrRev(sLinkFile, IO.Path.DirectorySeparatorChar) - 1)
        sFileName = Mid$(sLinkFile, InStrRev(sLinkFile, IO.Path.DirectorySeparatorChar) + 1)
        ' '    // Prüfen ob Datei reinen Chars entspricht.
        iLinkFile = FreeFile()
        ' Opening for output creates an empty file, or truncates an existing one. This lets the
        ' Shell namespace find an item named sFileName for GetLink.
        FileOpen(iLinkFile, sLinkFile, OpenMode.Output)
        FileClose(iLinkFile)
        ' '    // Ordner mit Hilfe der Shell-API instanzieren.
        oDir = oShell.NameSpace(sPath)
        ' '    // Link holen falls er schon existiert.
        ' '    // Oder neuen Link erstellen.
        oLink = oDir.Items.Item(sFileName).GetLink
        ' '    // Link Parameter einrichten.
        With oLink
            ' Optional values are applied only when non-empty. The icon always uses index 0 within
            ' sICOFile.
            If sICOFile <> "" Then .SetIconLocation(sICOFile, 0)
            If sArguments <> "" Then .Arguments = sArguments
            If sDescription <> "" Then .Description = sDescription
            If sWorkingDir <> "" Then .WorkingDirectory = sWorkingDir
            .Path = sTargetFile
            .Save()
        End With
        If Not oLink Is Nothing Then oLink = Nothing
        If Not oDir Is Nothing Then oDir = Nothing
        If Not oShell Is Nothing Then oShell = Nothing
    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
        Dim sTARGETFOLDER As String
        Try
            ' Laufende Prozesse beenden
            Try
                Dim proc As System.Diagnostics.Process
                Dim procs() As System.Diagnostics.Process
                ' The inner Try lets a failure while finding or killing processes still allow the
                ' shortcut deletion below.
                procs = System.Diagnostics.Process.GetProcessesByName(Context.Parameters.Item("APPTITLE").ToString.Trim)
                For Each proc In procs
                    proc.Kill()
                Next
            Catch
            End Try

            Dim AU As Boolean = False
            If Context.Parameters.Item("AU") IsNot Nothing Then
                ' Val reads the leading number. "2" gives 2 and counts as AU, while "0", "" or
                ' "abc" give 0 and select the per-user folders.
                If CInt(Val(Context.Parameters.Item("AU").ToString.Trim)) > 0 Then
                    AU = True
                End If
            End If
            If AU Then
                If Context.Parameters.Item("LINKAUTO") IsNot Nothing Then
                    If Context.Parameters.Item("LINKAUTO").ToString.Trim = "1" Then
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Common Startup", "", False, ""), String).Trim
                    End If
                End If
                If Context.Parameters.Item("LINKDESC") IsNot Nothing Then
                    If Context.Parameters.Item("LINKDESC").ToString.Trim = "1" Then
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Common Desktop", "", False, ""), String).Trim
                    End If
                End If
            Else
                If Context.Parameters.Item("LINKAUTO") IsNot Nothing Then
                    If Context.Parameters.Item("LINKAUTO").ToString.Trim = "1" Then
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Startup", "", False, ""), String).Trim

                    End If
                End If
                If Context.Parameters.Item("LINKDESC") IsNot Nothing Then
                    If Context.Parameters.Item("LINKDESC").ToString.Trim = "1" Then
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Desktop", "", False, ""), String).Trim
                    End If
                End If
            End If
            ' When neither flag is "1", sTARGETFOLDER stays Nothing, which VB compares equal to
            ' "", so nothing is deleted.
            If sTARGETFOLDER <> "" Then
                sTARGETFOLDER = IO.Path.Combine(sTARGETFOLDER, Context.Parameters.Item("APPTITLE").ToString.Trim & ".lnk")

                If IO.File.Exists(sTARGETFOLDER) Then
                    IO.File.Delete(sTARGETFOLDER)
                End If
            End If
        Catch ex As Exception
        End Try
        ' Runs even when the code above failed, because every exception is caught before this
        ' point.
        MyBase.Uninstall(savedState)
    End Sub

    Public Overrides Sub Install(ByVal stateSaver As IDictionary)
        Dim sTARGETFOLDER As String
        Try
            sTARGETFOLDER = ""
            Dim MODE As String
            MODE = ""
            Dim AU As Boolean = False
            ' With LANG "1", an empty L.txt is created in APPPATH if it is absent. Dispose closes
            ' the handle that File.Create returns.
            If Context.Parameters.Item("LANG") IsNot Nothing AndAlso Context.Parameters.Item("LANG").ToString.Trim = "1" Then
                If Not IO.File.Exists(IO.Path.Combine(Context.Parameters.Item("APPPATH").ToString.Trim, "L.txt")) Then
                    IO.File.Create(IO.Path.Combine(Context.Parameters.Item("APPPATH").ToString.Trim, "L.txt")).Dispose()
                End If
            End If
            If Context.Parameters.Item("AU") IsNot Nothing Then
                If CInt(Val(Context.Parameters.Item("AU").ToString.Trim)) > 0 Then
                    AU = True
                End If
            End If
            If AU Then
                If Context.Parameters.Item("LINKAUTO") IsNot Nothing Then
                    If Context.Parameters.Item("LINKAUTO").ToString.Trim = "1" Then
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Common Startup", "", False, ""), String).Trim
                    End If
                    ' MODE becomes "hide" whenever LINKAUTO is present, whatever its value. If
                    ' LINKAUTO is "0" and LINKDESC is "1", the desktop shortcut still gets "hide".
                    MODE = "hide"
                End If
                If Context.Parameters.Item("LINKDESC") IsNot Nothing Then
                    If Context.Parameters.Item("LINKDESC").ToString.Trim = "1" Then
                        ' Because this check runs after LINKAUTO, a LINKDESC of "1" replaces the
                        ' startup folder, and only one shortcut is made.
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Common Desktop", "", False, ""), String).Trim
                    End If
                End If
            Else
                If Context.Parameters.Item("LINKAUTO") IsNot Nothing Then
                    If Context.Parameters.Item("LINKAUTO").ToString.Trim = "1" Then
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Startup", "", False, ""), String).Trim
                    End If
                    MODE = "hide"
                End If
                If Context.Parameters.Item("LINKDESC") IsNot Nothing Then
                    If Context.Parameters.Item("LINKDESC").ToString.Trim = "1" Then
                        sTARGETFOLDER = CType(RegNet.REG_GetValue(RegNet.RegLoc.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Desktop", "", False, ""), String).Trim
                    End If
                End If
            End If
            If sTARGETFOLDER <> "" Then
                sTARGETFOLDER = IO.Path.Combine(sTARGETFOLDER, Context.Parameters.Item("APPTITLE").ToString.Trim & ".lnk")
                ' MODE is the fourth positional argument and so becomes sArguments. The shortcut
                ' then starts APPTITLE.exe with "hide" whenever MODE was set.
                CreateShortcut(sTARGETFOLDER, IO.Path.Combine(Context.Parameters.Item("APPPATH").ToString.Trim, Context.Parameters.Item("APPTITLE").ToString.Trim & ".exe"), IO.Path.Combine(Context.Parameters.Item("APPPATH").ToString.Trim, Context.Parameters.Item("APPTITLE").ToString.Trim & ".ICO"), MODE)
            End If
        Catch ex As Exception
        End Try
        ' The base Install runs after the shortcut step, whether or not that step succeeded.
        MyBase.Install(stateSaver)
    End Sub
End Class
