// Stand-in for the WinNT provider of System.DirectoryServices (DirectoryEntry on "WinNT://<machine>,computer" paths,
// the machine's local users and groups), with the members SolneRel's Helper/LocalMachine calls. Mono has only the
// LDAP provider. This one answers from this machine's /etc/passwd and /etc/group and changes them with the
// system's own tools (useradd, groupadd, gpasswd, chpasswd, usermod, userdel, groupdel).
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace System.DirectoryServices
{
    public class DirectoryEntry : Component
    {
        readonly string machine;
        internal readonly string schemaClass;

        /// <summary>"WinNT://machine,computer", or "WinNT://machine/name,user|group" for an account.</summary>
        public DirectoryEntry(string path)
        {
            if (!path.StartsWith("WinNT://", StringComparison.OrdinalIgnoreCase)) throw new NotSupportedException("Only WinNT:// paths are served: " + path);
            var p = path.Substring(8).Split(',');
            var parts = p[0].Split('/');
            machine = parts[0];
            Name = parts.Length > 1 ? parts[1] : machine;
            schemaClass = p.Length > 1 ? p[1] : parts.Length > 1 ? "user" : "computer";
            Children = new DirectoryEntries(this);
        }

        /// <summary>Wraps a member object that a group's "members" call returned.</summary>
        public DirectoryEntry(object adsObject) : this(((DirectoryEntry)adsObject).Path) { }

        internal DirectoryEntry(string machine, string name, string schemaClass) : this("WinNT://" + machine + "/" + name + "," + schemaClass) { }

        public string Name { get; }
        public string Path => "WinNT://" + machine + (schemaClass == "computer" ? ",computer" : "/" + Name + "," + schemaClass);
        public DirectoryEntries Children { get; }
        internal string Machine => machine;

        /// <summary>The account's properties; userFlags reads ADS_UF_NORMAL_ACCOUNT, with ADS_UF_ACCOUNTDISABLE while locked.</summary>
        public PropertyCollection Properties => new PropertyCollection(this);
        internal int UserFlags => 0x200 | (File.ReadAllLines("/etc/shadow").Select(l => l.Split(':')).Any(f => f[0] == Name && f[1].StartsWith("!")) ? 2 : 0);

        /// <summary>Calls an ADSI method of a user or group: members, Add, Remove, Put, SetPassword.</summary>
        public object Invoke(string methodName, params object[] args)
        {
            switch (methodName.ToLowerInvariant())
            {
                case "members":
                    var g = Accounts.Group(Name);
                    var gid = g[2];
                    return g[3].Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)
                        .Concat(Accounts.Users().Where(u => u[3] == gid).Select(u => u[0]))
                        .Distinct().Select(n => new DirectoryEntry(machine, n, "user")).ToArray();
                case "add":
                    Accounts.Run("gpasswd", null, "-a", new DirectoryEntry((string)args[0]).Name, Name); return null;
                case "remove":
                    Accounts.Run("gpasswd", null, "-d", new DirectoryEntry((string)args[0]).Name, Name); return null;
                case "setpassword":
                    Accounts.Run("chpasswd", Name + ":" + args[0]); return null;
                case "put":
                    var key = (string)args[0];
                    if (schemaClass == "user" && key.Equals("Description", StringComparison.OrdinalIgnoreCase))
                        Accounts.Run("usermod", null, "-c", (string)args[1], Name);
                    if (schemaClass == "user" && key.Equals("userFlags", StringComparison.OrdinalIgnoreCase))
                        Accounts.Run("usermod", null, (Convert.ToInt32(args[1]) & 2) != 0 ? "-L" : "-U", Name); // ADS_UF_ACCOUNTDISABLE
                    return null; // /etc/group has no description field: a group's Description is not kept
                default:
                    throw new NotSupportedException("WinNT method " + methodName);
            }
        }

        /// <summary>Creates the users and groups added through Children since the last commit.</summary>
        public void CommitChanges() => Children.Commit();

        public void Close() { }
    }

    public class PropertyCollection
    {
        readonly DirectoryEntry entry;
        internal PropertyCollection(DirectoryEntry entry) { this.entry = entry; }
        public PropertyValueCollection this[string name] => new PropertyValueCollection { Value = name.Equals("userFlags", StringComparison.OrdinalIgnoreCase) ? (object)entry.UserFlags : null };
    }

    public class PropertyValueCollection
    {
        public object Value { get; internal set; }
    }

    public class DirectoryEntries
    {
        readonly DirectoryEntry parent;
        readonly List<DirectoryEntry> added = new List<DirectoryEntry>();
        internal DirectoryEntries(DirectoryEntry parent) { this.parent = parent; }

        /// <summary>The user or group of that name; throws when the machine has none.</summary>
        public DirectoryEntry Find(string name, string schemaClassName)
        {
            var user = schemaClassName != "group" ? Accounts.Users().FirstOrDefault(u => u[0].Equals(name, StringComparison.OrdinalIgnoreCase)) : null;
            if (user != null) return new DirectoryEntry(parent.Machine, user[0], "user");
            var group = schemaClassName != "user" ? Accounts.Groups().FirstOrDefault(g => g[0].Equals(name, StringComparison.OrdinalIgnoreCase)) : null;
            if (group != null) return new DirectoryEntry(parent.Machine, group[0], "group");
            throw schemaClassName == "group" ? new COMException("The group name could not be found.", unchecked((int)0x800708AC))
                : new COMException("The user name could not be found.", unchecked((int)0x800708AD));
        }

        /// <summary>A new user or group, created on the machine by the parent's CommitChanges.</summary>
        public DirectoryEntry Add(string name, string schemaClassName)
        {
            var e = new DirectoryEntry(parent.Machine, name, schemaClassName);
            added.Add(e);
            return e;
        }

        public void Remove(DirectoryEntry entry) => Accounts.Run(entry.schemaClass == "group" ? "groupdel" : "userdel", null, entry.Name);

        internal void Commit()
        {
            foreach (var e in added) Accounts.Run(e.schemaClass == "group" ? "groupadd" : "useradd", null, e.Name);
            added.Clear();
        }
    }

    static class Accounts
    {
        public static IEnumerable<string[]> Users() => File.ReadAllLines("/etc/passwd").Select(l => l.Split(':')).Where(f => f.Length > 3);
        public static IEnumerable<string[]> Groups() => File.ReadAllLines("/etc/group").Select(l => l.Split(':')).Where(f => f.Length > 3);
        public static string[] Group(string name) => Groups().First(g => g[0] == name);

        /// <summary>Runs a system tool, with input on its stdin; throws its error text when it fails.</summary>
        public static void Run(string tool, string input, params string[] args)
        {
            var psi = new ProcessStartInfo(tool, string.Join(" ", args.Select(a => "\"" + a.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"")))
            { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true };
            using (var p = Process.Start(psi))
            {
                p.StandardInput.Write(input == null ? "" : input + "\n");
                p.StandardInput.Close();
                p.StandardOutput.ReadToEnd();
                var err = p.StandardError.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0) throw new InvalidOperationException(tool + ": " + err.Trim());
            }
        }
    }
}
