// Stand-in for the .NET Framework's installutil.exe, the host that runs an assembly's [RunInstaller(true)] installer
// classes: installutil [/u] [/name=value ...] assembly. Mono's installutil.exe takes no /name=value parameters, leaves
// Installer.Context unset and runs Install for /u; this one hands the parameters over in Context.Parameters as given.
using System;
using System.Collections;
using System.ComponentModel;
using System.Configuration.Install;
using System.Linq;
using System.Reflection;

static class InstallUtil
{
    static int Main(string[] args)
    {
        var uninstall = false;
        string file = null;
        var context = new InstallContext();
        foreach (var a in args)
        {
            var i = a.IndexOf('=');
            if (a == "/u" || a == "-u" || a.Equals("/uninstall", StringComparison.OrdinalIgnoreCase)) uninstall = true;
            else if (System.IO.File.Exists(a)) file = a; // before options: an absolute path here starts with "/" too
            else if (a.StartsWith("/") || a.StartsWith("-")) context.Parameters[i < 0 ? a.Substring(1) : a.Substring(1, i - 1)] = i < 0 ? "true" : a.Substring(i + 1).Trim('"');
        }
        if (file == null) { Console.Error.WriteLine("usage: installutil [/u] [/name=value ...] assembly"); return 1; }
        context.Parameters["assemblypath"] = System.IO.Path.GetFullPath(file);
        foreach (var t in Assembly.LoadFrom(file).GetTypes().Where(t => t.IsSubclassOf(typeof(Installer)) && t.GetCustomAttribute<RunInstallerAttribute>()?.RunInstaller == true))
        {
            var installer = (Installer)Activator.CreateInstance(t);
            installer.Context = context;
            var state = new Hashtable();
            if (uninstall) installer.Uninstall(state);
            else { installer.Install(state); installer.Commit(state); }
            Console.WriteLine((uninstall ? "Uninstalled: " : "Installed: ") + t.FullName);
        }
        return 0;
    }
}
