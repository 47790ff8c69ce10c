// Stand-in for Shell32 (the Windows Shell's "Microsoft Shell Controls And Automation" objects: Shell, Folder,
// FolderItems, FolderItem, ShellLinkObject) with the members SolneRel's InstallerShortcut calls. A shortcut is kept
// as a plain text file of "Name=value" lines under a "[Shortcut]" header; an empty file is a new shortcut.
using System.IO;
using System.Linq;

namespace Shell32
{
    public class Shell
    {
        /// <summary>The folder at the given path, or null when there is none.</summary>
        public Folder NameSpace(object vDir) => Directory.Exists(vDir as string) ? new Folder((string)vDir) : null;
    }

    public class Folder
    {
        readonly string path;
        internal Folder(string path) { this.path = path; }
        public FolderItems Items() => new FolderItems(path);
    }

    public class FolderItems
    {
        readonly string path;
        internal FolderItems(string path) { this.path = path; }
        /// <summary>The item of that name in the folder, or null when there is none.</summary>
        public FolderItem Item(object index)
        {
            var file = Path.Combine(path, (string)index);
            return File.Exists(file) || Directory.Exists(file) ? new FolderItem(file) : null;
        }
    }

    public class FolderItem
    {
        readonly string path;
        internal FolderItem(string path) { this.path = path; }
        public object GetLink => new ShellLinkObject(path);
    }

    public class ShellLinkObject
    {
        readonly string file;
        string icon = "";
        int iconIndex;

        internal ShellLinkObject(string file)
        {
            this.file = file;
            var f = File.ReadAllLines(file).Where(l => l.Contains("=")).ToDictionary(l => l.Substring(0, l.IndexOf('=')), l => l.Substring(l.IndexOf('=') + 1));
            string Field(string name) => f.TryGetValue(name, out var v) ? v : "";
            Path = Field("Path"); Arguments = Field("Arguments"); Description = Field("Description"); WorkingDirectory = Field("WorkingDirectory");
            icon = Field("IconLocation"); int.TryParse(Field("IconIndex"), out iconIndex);
        }

        public string Path { get; set; }
        public string Arguments { get; set; }
        public string Description { get; set; }
        public string WorkingDirectory { get; set; }
        public void SetIconLocation(string bs, int iIcon) { icon = bs; iconIndex = iIcon; }

        /// <summary>Writes the shortcut's fields to its file (or to vFile when given).</summary>
        public void Save(object vFile = null) => File.WriteAllLines((vFile as string) ?? file, new[] {
            "[Shortcut]", "Path=" + Path, "Arguments=" + Arguments, "WorkingDirectory=" + WorkingDirectory,
            "Description=" + Description, "IconLocation=" + icon, "IconIndex=" + iconIndex });
    }
}
