// Stand-in for Microsoft SQL Server: its databases, kept as one plain text file per database
// (<name>.db) in the data folder, and its backup media files, in the same text form.
// A database file, one item per line, values written as in T-SQL ([names], N'strings', numbers, NULL):
//   name [Shop]                                   required; every other line may be left out
//   id 5 / created '2024-01-31 12:00:00' / state ONLINE|RESTORING / access MULTI_USER|SINGLE_USER / owner [sa]
//   file D [Shop] N'/data/Shop.mdf'               data (D) and log (L) files: logical and physical name
//   table [dbo].[Items] ([Id] int, [Name] nvarchar)   types: int bigint float bit nvarchar datetime uniqueidentifier
//   row (1, N'Apple')                             rows and indexes belong to the table above them
//   index [PK_Items] 42.5                         an index and its fragmentation in percent
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace SqlStandIn
{
    class DbFile { public string Type, LogicalName, PhysicalName; }

    class Index { public string Name; public double Fragmentation; }

    class Table
    {
        public string Schema = "dbo", Name;
        public List<Col> Cols = new List<Col>();
        public List<object[]> Rows = new List<object[]>();
        public List<Index> Indexes = new List<Index>();
    }

    class Database
    {
        public string Name, State = "ONLINE", Access = "MULTI_USER", Owner = "sa";
        public int Id;
        public DateTime Created = DateTime.Now;
        public string FullBackup = "", RestoreBase = "";  // last full backup set (base of differentials); full set restored while RESTORING
        public List<DbFile> Files = new List<DbFile>();
        public List<Table> Tables = new List<Table>();

        /// <summary>
        /// An empty schema matches a table in any schema, taking the first in file order. SQL
        /// Server instead resolves an unqualified name through the user's default schema and then
        /// dbo.
        /// </summary>
        public Table FindTable(string schema, string name) =>
            Tables.FirstOrDefault(t => t.Name.Equals(name, StringComparison.OrdinalIgnoreCase) && (schema == "" || t.Schema.Equals(schema, StringComparison.OrdinalIgnoreCase)));

        // ---- text form ----

        static string N(string s) => "[" + s.Replace("]", "]]") + "]";
        static string S(string s) => "N'" + s.Replace("'", "''") + "'";

        public static string Lit(object v)
        {
            if (v == null) return "NULL";
            if (v is string) return S((string)v);
            if (v is bool) return (bool)v ? "1" : "0";
            if (v is DateTime) return "'" + ((DateTime)v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) + "'";
            if (v is double) return ((double)v).ToString("R", CultureInfo.InvariantCulture);
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        public void Write(TextWriter w)
        {
            w.WriteLine("name " + N(Name));
            w.WriteLine("id " + Id);
            w.WriteLine("created " + Lit(Created));
            w.WriteLine("state " + State);
            w.WriteLine("access " + Access);
            w.WriteLine("owner " + N(Owner));
            if (FullBackup != "") w.WriteLine("fullbackup " + S(FullBackup));
            if (RestoreBase != "") w.WriteLine("restorebase " + S(RestoreBase));
            foreach (var f in Files) w.WriteLine("file " + f.Type + " " + N(f.LogicalName) + " " + S(f.PhysicalName));
            foreach (var t in Tables)
            {
                w.WriteLine("table " + N(t.Schema) + "." + N(t.Name) + " (" + string.Join(", ", t.Cols.Select(c => N(c.Name) + " " + c.Type)) + ")");
                foreach (var r in t.Rows) w.WriteLine("row (" + string.Join(", ", r.Select(Lit)) + ")");
                foreach (var i in t.Indexes) w.WriteLine("index " + N(i.Name) + " " + i.Fragmentation.ToString("R", CultureInfo.InvariantCulture));
            }
        }

        /// <summary>Reads the lines of one database up to the end of the lines or an "end" line.</summary>
        public static Database Read(IEnumerator<string> lines, string dataDir)
        {
            var d = new Database();
            Table t = null;
            while (lines.MoveNext())
            {
                var line = lines.Current.Trim();
                if (line == "" || line.StartsWith("#") || line.StartsWith("--")) continue;
                if (line == "end") break;
                var p = new Parser(line, new Dictionary<string, object>());
                var key = p.Next().Text.ToLowerInvariant();
                switch (key)
                {
                    case "name": d.Name = p.Ident(); break;
                    case "id": d.Id = (int)p.Number(); break;
                    case "created": d.Created = DateTime.Parse(p.StrValue(), CultureInfo.InvariantCulture); break;
                    case "state": d.State = p.Ident().ToUpperInvariant(); break;
                    case "access": d.Access = p.Ident().ToUpperInvariant(); break;
                    case "owner": d.Owner = p.Ident(); break;
                    case "fullbackup": d.FullBackup = p.StrValue(); break;
                    case "restorebase": d.RestoreBase = p.StrValue(); break;
                    case "file": d.Files.Add(new DbFile { Type = p.Ident().ToUpperInvariant(), LogicalName = p.Ident(), PhysicalName = p.StrValue() }); break;
                    case "table":
                        t = new Table();
                        var parts = p.MultiName();
                        t.Name = parts.Last(); if (parts.Count > 1) t.Schema = parts[parts.Count - 2];
                        t.Cols = Engine.ColumnList(p);
                        d.Tables.Add(t);
                        break;
                    case "row":
                        if (t == null) throw new InvalidDataException("row before table: " + line);
                        t.Rows.Add(Engine.ValueRow(p, t.Cols));
                        break;
                    case "index":
                        if (t == null) throw new InvalidDataException("index before table: " + line);
                        t.Indexes.Add(new Index { Name = p.Ident(), Fragmentation = p.AtEnd ? 0 : p.Number() });
                        break;
                    default: throw new InvalidDataException("unknown line: " + line);
                }
                if (!p.AtEnd) throw new InvalidDataException("unexpected text in line: " + line);
            }
            if (d.Name == null) return null;
            if (!d.Files.Any(f => f.Type == "D")) d.Files.Add(new DbFile { Type = "D", LogicalName = d.Name, PhysicalName = Path.Combine(dataDir, d.Name + ".mdf") });
            if (!d.Files.Any(f => f.Type == "L")) d.Files.Add(new DbFile { Type = "L", LogicalName = d.Name + "_log", PhysicalName = Path.Combine(dataDir, d.Name + "_log.ldf") });
            return d;
        }

        public Database Copy()
        {
            var sw = new StringWriter(); Write(sw);
            return Read(((IEnumerable<string>)sw.ToString().Split('\n')).GetEnumerator(), "");
        }
    }

    /// <summary>The databases in the data folder; every call reads the files again, so hand edits count at once.</summary>
    static class Store
    {
        public static string Dir;

        static string FileOf(string name)
        {
            foreach (var c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
            return Path.Combine(Dir, name + ".db");
        }

        public static List<Database> All()
        {
            var l = new List<Database>();
            foreach (var f in Directory.GetFiles(Dir, "*.db").OrderBy(x => x, StringComparer.Ordinal))
            {
                Database d;
                try { d = Database.Read(((IEnumerable<string>)File.ReadAllLines(f)).GetEnumerator(), Dir); }
                catch (Exception e) { Console.Error.WriteLine("skipping " + f + ": " + e.Message); continue; }
                if (d != null) l.Add(d);
            }
            foreach (var d in l.Where(x => x.Id == 0)) { d.Id = Math.Max(4, l.Max(x => x.Id)) + 1; WriteFile(d); } // a hand-written file gets its id once, above the system databases
            return l.OrderBy(d => d.Id).ToList();
        }

        /// <summary>
        /// Names always compare ignoring case here. SQL Server follows the server collation, which
        /// can be case-sensitive.
        /// </summary>
        public static Database Find(string name) => All().FirstOrDefault(d => d.Name.Equals(name ?? "", StringComparison.OrdinalIgnoreCase));

        public static Database Get(string name)
        {
            var d = Find(name);
            if (d == null) throw new SqlError(911, "Database '" + name + "' does not exist. Make sure that the name is entered correctly.");
            return d;
        }

        public static void Save(Database d)
        {
            var old = All().FirstOrDefault(x => x.Id == d.Id && d.Id != 0);
            if (old != null && !old.Name.Equals(d.Name, StringComparison.OrdinalIgnoreCase)) File.Delete(FileOf(old.Name));
            if (d.Id == 0) d.Id = Math.Max(4, All().Select(x => x.Id).DefaultIfEmpty(0).Max()) + 1;
            WriteFile(d);
        }

        static void WriteFile(Database d)
        {
            var sw = new StringWriter();
            sw.WriteLine("# database of the SQL Server stand-in (stubs/SqlServer); the format is described in its Store.cs");
            d.Write(sw);
            File.WriteAllText(FileOf(d.Name), sw.ToString());
        }

        public static void Delete(Database d) => File.Delete(FileOf(d.Name));

        /// <summary>Sets the file name master reports as its data file (sysdatabases.filename).</summary>
        public static void SetMasterFile(string name)
        {
            var m = Find("master");
            m.Files.First(f => f.Type == "D").PhysicalName = name;
            Save(m);
        }

        /// <summary>Creates master, tempdb, model and msdb when missing.</summary>
        public static void EnsureSystem()
        {
            Directory.CreateDirectory(Dir);
            var names = new[] { "master", "tempdb", "model", "msdb" };
            var datas = new[] { "master", "tempdb", "model", "MSDBData" };
            var logical = new[] { "master", "tempdev", "modeldev", "MSDBData" };
            var logicalLog = new[] { "mastlog", "templog", "modellog", "MSDBLog" };
            for (int i = 0; i < 4; i++)
            {
                if (Find(names[i]) != null) continue;
                var d = new Database { Name = names[i], Id = i + 1 };
                d.Files.Add(new DbFile { Type = "D", LogicalName = logical[i], PhysicalName = Path.Combine(Dir, datas[i] + ".mdf") });
                d.Files.Add(new DbFile { Type = "L", LogicalName = logicalLog[i], PhysicalName = Path.Combine(Dir, logicalLog[i] + ".ldf") });
                Save(d);
            }
        }
    }

    /// <summary>One backup set of a backup media file.</summary>
    class BackupSet
    {
        public int Type = 1, Position = 1, Device = 2; // 1 full, 5 differential; device 2 disk, 7 virtual device
        public string Guid = System.Guid.NewGuid().ToString(), Base = "", Server = "", User = "";
        public DateTime Start = DateTime.Now, Finish = DateTime.Now;
        public Database Db;

        public const string Magic = "-- backup media of the SQL Server stand-in (stubs/SqlServer)";

        public string Text()
        {
            var w = new StringWriter();
            w.WriteLine("backupset " + Position);
            w.WriteLine("type " + Type);
            w.WriteLine("guid N'" + Guid + "'");
            if (Base != "") w.WriteLine("base N'" + Base + "'");
            w.WriteLine("server " + Database.Lit(Server));
            w.WriteLine("user " + Database.Lit(User));
            w.WriteLine("device " + Device);
            w.WriteLine("start " + Database.Lit(Start));
            w.WriteLine("finish " + Database.Lit(Finish));
            Db.Write(w);
            w.WriteLine("end");
            return w.ToString();
        }

        /// <summary>Reads the backup sets of a media file's bytes; bytes that are no backup give error 3241.</summary>
        public static List<BackupSet> ReadMedia(byte[] bytes, string device)
        {
            var text = Encoding.UTF8.GetString(bytes);
            var lines = ((IEnumerable<string>)text.Replace("\r", "").Split('\n')).GetEnumerator();
            var bad = new SqlError(3241, "The media family on device '" + device + "' is incorrectly formed. SQL Server cannot process this media family.");
            if (!lines.MoveNext() || lines.Current != Magic) throw bad;
            var sets = new List<BackupSet>();
            try
            {
                BackupSet s = null; var dbLines = new List<string>();
                while (lines.MoveNext())
                {
                    var p = new Parser(lines.Current, new Dictionary<string, object>());
                    if (p.AtEnd) continue;
                    var key = p.Next().Text;
                    if (s == null && key != "backupset") throw bad;
                    switch (key)
                    {
                        case "backupset": s = new BackupSet { Position = (int)p.Number() }; dbLines.Clear(); break;
                        case "type": s.Type = (int)p.Number(); break;
                        case "guid": s.Guid = p.StrValue(); break;
                        case "base": s.Base = p.StrValue(); break;
                        case "server": s.Server = p.StrValue(); break;
                        case "user": s.User = p.StrValue(); break;
                        case "device": s.Device = (int)p.Number(); break;
                        case "start": s.Start = DateTime.Parse(p.StrValue(), CultureInfo.InvariantCulture); break;
                        case "finish": s.Finish = DateTime.Parse(p.StrValue(), CultureInfo.InvariantCulture); break;
                        case "end":
                            s.Db = Database.Read(((IEnumerable<string>)dbLines).GetEnumerator(), Store.Dir);
                            if (s.Db == null) throw bad;
                            sets.Add(s); s = null;
                            break;
                        default: dbLines.Add(lines.Current); break;
                    }
                }
                if (s != null) throw bad;
            }
            catch (SqlError) { throw bad; }
            catch (FormatException) { throw bad; }
            catch (InvalidDataException) { throw bad; }
            if (sets.Count == 0) throw bad;
            return sets;
        }
    }
}
