Imports System.Configuration.Install
Imports Microsoft.Win32

Public Class InstallerShortcutTests
    ''' <summary>
    ''' The test points the value under this key at a temp folder, so Install writes the shortcut
    ''' there and not into the real folder.
    ''' </summary>
    Private Const ShellFolders As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

    ' The setup action as the installer runs it: Install leaves the shortcut in the folder that the
    ' registry names (the autostart one starts the program with "hide"), Uninstall removes it.
    <Theory>
    <InlineData("0", "LINKDESC", "Desktop", "")>
    <InlineData("1", "LINKAUTO", "Common Startup", "hide")>
    Public Sub InstallLeavesTheLinkAndUninstallRemovesIt(ByVal AU As String, ByVal Kind As String, ByVal Folder As String, ByVal Args As String)
        ' AU "1" means all users, so Common Startup is looked up under LocalMachine; otherwise
        ' Desktop comes from CurrentUser.
        Dim Hive As RegistryKey = If(AU = "1", Registry.LocalMachine, Registry.CurrentUser)
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "setup-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim Key As RegistryKey = Hive.CreateSubKey(ShellFolders)
        ' A Nothing result means the value did not exist; Finally then deletes it instead of
        ' writing it back.
        Dim Before As Object = Key.GetValue(Folder)
        Key.SetValue(Folder, Dir)
        Try
            Dim Setup As New InstallerShortcut With {.Context = New InstallContext()}
            Setup.Context.Parameters("APPPATH") = Dir
            Setup.Context.Parameters("APPTITLE") = "SolneRelSetupTest"
            Setup.Context.Parameters("AU") = AU
            ' Kind chooses the shortcut: LINKDESC for the desktop one, LINKAUTO for the autostart
            ' one.
            Setup.Context.Parameters(Kind) = "1"
            Setup.Install(New Hashtable())
            Dim Link As String = Path.Combine(Dir, "SolneRelSetupTest.lnk")
            ' The link is read as text lines in the form Key=Value.
            Dim Lines As String() = File.ReadAllLines(Link)
            Assert.Contains("Path=" & Path.Combine(Dir, "SolneRelSetupTest.exe"), Lines)
            Assert.Contains("Arguments=" & Args, Lines)
            Setup.Uninstall(New Hashtable())
            Assert.False(File.Exists(Link))
        Finally
            If Before Is Nothing Then Key.DeleteValue(Folder) Else Key.SetValue(Folder, Before)
            Directory.Delete(Dir, True)
        End Try
    End Sub
End Class
